' Keeps a named group of string settings in a DataSet backed by an XML file under appPath\System,
' or by an explicit *cnf file, loading it on construction and rewriting the file after each
' change. Each instance registers itself by name in the shared dicSetRes dictionary and removes
' itself on close. Reads and writes go through the indexers to getItem, setItem and add, which
' store values of settings whose names end in FILE, ATEI, PATH or PFAD relative to appPath and
' expand them back into full paths on read. Every setting read or written is recorded in colKey,
' and Reorganize later drops unrecorded rows and reorders the rest by first use. After loading and
' after each save, the whole DataSet XML goes to cXMLDataSvr.WriteXmlToSymbol when the PLC table
' holds a non-empty XPath and externKonfig is false.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ADODB
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient

Public Class clsMySettings
    ''' <summary>
    ''' Raised by saveSettings only when fireEvent is true (Save(True), Reorganize) and always by
    ''' Reload.
    ''' </summary>
    Event SettingsSaved()
    ''' <summary>
    ''' Holds the table "dataentry", the table "PLC" with one XPath row, and a table named after
    ''' name whose primary key is Setting; loadSettings replaces the whole DataSet.
    ''' </summary>
    Public dataSetSetting As DataSet


    ''' <summary>
    ''' Serves as the table name in dataSetSetting, the base name of the settings file and the key
    ''' in dicSetRes.
    ''' </summary>
    Private name As String
    ''' <summary>
    ''' Set by New(appPath, cnfPath) of the tray programs: their settings file itself.
    ''' </summary>
    Private cnfFile As String = ""
    ''' <summary>
    ''' Setting names used through this instance, in order of first use, with each name as both key
    ''' and item; Collection.Add throws on an existing key, hence every Contains check before Add.
    ''' </summary>
    Dim colKey As Collection = New Collection

    Public Overrides Function ToString() As String
        Return name
    End Function

    ''' <summary>
    ''' The folder whose System folder holds the settings file: the program's appPath, shared by all
    ''' settings of the program.
    ''' </summary>
    Public Property appPath() As String
        Get
            ' Stored in modPublic, so setting it through any instance changes it for every
            ' instance.
            Return modPublic.appPath
        End Get
        Set(ByVal value As String)
            modPublic.appPath = value
        End Set
    End Property

    ''' <summary>
    ''' For a program that names its own folder, e.g. New("Autostart", appPath): the settings are
    ''' read from appPath\System\SettingsName.xse.
    ''' </summary>
    Public Sub New(ByVal SettingsName As String, ByVal appPath As String)
        ' New(appPath, cnfPath) of the tray programs (projNetXMLLoader, projNetWriteQUAMEVEX): the
        ' second argument is their settings file (*.xcnf, *.bcnf), named after it.
        If Path.GetExtension(appPath).ToLower.EndsWith("cnf") Then
            ' Here the first argument is the folder and the second the file: New("C:\Prog",
            ' "C:\Prog\Line1.xcnf") gives appPath "C:\Prog", table "Line1" and reads the xcnf file
            ' itself.
            cnfFile = appPath
            Me.appPath = SettingsName
            init(Path.GetFileNameWithoutExtension(cnfFile))
            ' The file's settings are read by the program's component, not through this instance:
            ' all count as in use, so Reorganize keeps them.
            For Each row As DataRow In dataSetSetting.Tables(name).Rows
                If Not colKey.Contains(row.Item("Setting").ToString) Then colKey.Add(row.Item("Setting").ToString, row.Item("Setting").ToString)
            Next
            ' Skips the plain init below, which would register and load a second time.
            Exit Sub
        End If
        Me.appPath = appPath
        init(SettingsName)
    End Sub

    ''' <summary>
    ''' Uses the shared appPath as it stands; init fills it in when it is still empty.
    ''' </summary>
    Public Sub New(ByVal SettingsName As String)
        init(SettingsName)
    End Sub

    Private Sub init(ByVal SettingsName As String)
        ' The dictionary is shared across instances and created on first use.
        If dicSetRes Is Nothing Then
            dicSetRes = New Dictionary(Of String, clsMySettings)
        End If
        Try
            ' A duplicate name only shows a message; this instance still loads, but the dictionary
            ' keeps the first one, so close on the duplicate leaves that entry alone.
            If dicSetRes.ContainsKey(SettingsName) Then
                cLog.msgBoxComm(" Settings " & SettingsName & " already exist's!", True)
            Else
                dicSetRes.Add(SettingsName, Me)
            End If
        Catch ex As Exception

        End Try
        ' Defaults to the startup folder and strips a trailing "\SERVER" of 7 characters,
        ' case-insensitively: "C:\Prog\Server" becomes "C:\Prog".
        If appPath = "" Then
            appPath = Application.StartupPath
            If appPath.ToUpper.EndsWith("\SERVER") Then
                appPath = appPath.Substring(0, appPath.Length - 7)
            End If
        End If
        ' Must be set before loading, because the file path and the table name are built from it.
        name = SettingsName
        Try
            Try
                Me.loadSettings()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Try

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub
    Public Sub close()
        Try
            ' Removes the registration only when this instance owns it; Clear empties the rows but
            ' keeps the tables and their columns.
            If dicSetRes.ContainsKey(name) AndAlso dicSetRes(name) Is Me Then
                dicSetRes.Remove(name)
            End If
            dataSetSetting.Clear()
        Catch ex As Exception

        End Try
    End Sub

#Region "Read / Save"
    ''' <summary>
    ''' Builds a fresh DataSet from the file, or creates the file, then pushes the result to the
    ''' PLC; the return value is always zero.
    ''' </summary>
    Private Function loadSettings() As Long
        loadSettings = Nothing
        Dim pk(0) As DataColumn
        Try
            Dim settingsFile As String
            settingsFile = appPath & "\System\" & Me.name & ".xse"
            ' A cnf file given to the constructor overrides the System\name.xse path.
            If cnfFile <> "" Then settingsFile = cnfFile
            dataSetSetting = New DataSet()
            dataSetSetting.DataSetName = "dataentry"
            If File.Exists(settingsFile) Then
                dataSetSetting.ReadXml(settingsFile)
                ' After ReadXml, createDataset adds any missing table or column and sets the
                ' primary key, so files written with fewer columns gain them.
                dataSetSetting = createDataset(Me.name)
            Else
                ' A missing file is created at once with the empty structure and a PLC row whose
                ' XPath is empty.
                dataSetSetting = createDataset(Me.name)
                dataSetSetting.WriteXml(settingsFile)
            End If

        Catch ex As Exception
            ' On any failure, whatever dataSetSetting holds at that point is written back to the
            ' settings file.
            saveSettings(False)
        End Try

        Try
            'write Plc
            writeToPlc()
        Catch ex As Exception

        End Try

    End Function
    Public Sub saveToDisk()
        saveSettings(False)
    End Sub
    ''' <summary>
    ''' Renumbers the index attribute to the current row order 0, 1, 2 … before writing, then pushes
    ''' the same XML to the PLC.
    ''' </summary>
    Private Function saveSettings(Optional ByVal fireEvent As Boolean = False) As Long
        saveSettings = 1

        Try
            Dim row As DataRow
            Dim index As Integer
            index = 0
            For Each row In dataSetSetting.Tables(Me.name).Rows
                row.Item("index") = index
                index = index + 1
            Next
            Dim settingsFile As String
            settingsFile = appPath & "\System\" & Me.name & ".xse"
            If cnfFile <> "" Then settingsFile = cnfFile
            dataSetSetting.WriteXml(settingsFile)
        Catch ex As Exception
            ' Without cLog the exception goes up to the caller; otherwise it is reported and the
            ' PLC write and event still run.
            If cLog Is Nothing Then Throw
            cLog.msgBoxComm(ex, "SaveSettings:" & name, True)
        End Try
        Try
            'write Plc
            writeToPlc()
        Catch ex As Exception

        End Try
        Try
            If fireEvent Then
                RaiseEvent SettingsSaved()
            End If
        Catch ex As Exception

        End Try


    End Function
#End Region

    ''' <summary>
    ''' Only adds what is absent, so it can run on a freshly read or an empty DataSet; it returns
    ''' dataSetSetting itself, not a copy.
    ''' </summary>
    Private Function createDataset(ByVal table As String) As Data.DataSet
        Dim myDatatable As DataTable = Nothing
        Dim dtColumn As DataColumn
        Dim pk(0) As DataColumn
        If dataSetSetting Is Nothing Then
            dataSetSetting = New DataSet
            dataSetSetting.DataSetName = "dataentry"
        End If
        Try
            If dataSetSetting.Tables.Contains("dataentry") = False Then
                myDatatable = New DataTable("dataentry")
                dataSetSetting.Tables.Add(myDatatable)
            End If


            If dataSetSetting.Tables.Contains("PLC") = False Then
                myDatatable = New DataTable("PLC")
                dataSetSetting.Tables.Add(myDatatable)
            Else
                myDatatable = dataSetSetting.Tables("PLC")
            End If
            If myDatatable.Columns.Contains("XPath") = False Then
                dtColumn = New DataColumn("XPath")
                dtColumn.DefaultValue = ""
                myDatatable.Columns.Add(dtColumn)
            End If
            ' write and writeToPlc read Rows(0) of PLC, so one row is always ensured here.
            If dataSetSetting.Tables("PLC").Rows.Count = 0 Then
                Dim row1 As DataRow = dataSetSetting.Tables("PLC").NewRow
                row1.Item("XPath") = ""
                dataSetSetting.Tables("PLC").Rows.Add(row1)
            End If

            If dataSetSetting.Tables.Contains(table) = False Then
                myDatatable = New DataTable(table)
                dataSetSetting.Tables.Add(myDatatable)
            Else
                myDatatable = dataSetSetting.Tables(table)
            End If

            'Primary Key 'setting'
            If myDatatable.Columns.Contains("Setting") = False Then
                dtColumn = New DataColumn("Setting")
                myDatatable.Columns.Add(dtColumn)
                pk(0) = dtColumn
            Else
                ' The name "setting" finds the column "Setting" because the column collection's
                ' indexer falls back to a case-insensitive match.
                pk(0) = myDatatable.Columns("setting")
            End If

            'Column 'value'
            If myDatatable.Columns.Contains("Value") = False Then
                dtColumn = New DataColumn("Value")
                myDatatable.Columns.Add(dtColumn)
            End If

            'Column 'favorite'
            If myDatatable.Columns.Contains("Favorite") = False Then
                dtColumn = New DataColumn("Favorite")
                myDatatable.Columns.Add(dtColumn)
            End If

            'Column 'help'
            If myDatatable.Columns.Contains("Help") = False Then
                dtColumn = New DataColumn("Help")
                myDatatable.Columns.Add(dtColumn)
            End If

            'Column 'index'
            If myDatatable.Columns.Contains("index") = False Then
                dtColumn = New DataColumn("index")
                ' Stored as an XML attribute of each row element instead of a child element.
                dtColumn.ColumnMapping = MappingType.Attribute
                myDatatable.Columns.Add(dtColumn)
            End If
            ' The key on Setting is what makes Rows.Find work; setting it throws if the file holds
            ' the same Setting twice, and that is reported.
            myDatatable.PrimaryKey = pk
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Return dataSetSetting

    End Function
    ''' <summary>
    ''' Public entry to saveSettings; the return value is always zero.
    ''' </summary>
    Public Function Save(Optional ByVal fireEvent As Boolean = False) As Long
        Save = Nothing
        saveSettings(fireEvent)

    End Function


    ''' <summary>
    ''' DataSource and DataMember together point a binding at the table named after this settings
    ''' group.
    ''' </summary>
    Public Function DataSource() As Data.DataSet
        Return dataSetSetting
    End Function
    Public Function DataMember() As String
        Return name
    End Function
    ''' <summary>
    ''' The editor form is shared and created on first call.
    ''' </summary>
    Public Sub Edit()
        Try
            If fEditMySettings Is Nothing Then fEditMySettings = New frmEditSettings
            fEditMySettings.Edit(Me)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the shared editor form as it already exists; owner is not passed on.
    ''' </summary>
    Public Sub Edit(ByVal owner As System.Windows.Forms.Form)
        Try
            fEditMySettings.Edit(Me)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unlike getItem, this does not record the name in colKey, so checking existence does not keep
    ''' a row through Reorganize.
    ''' </summary>
    Public Function Exist(ByVal Setting As String) As Boolean
        Exist = False
        Try
            If Setting = "" Then
                Exist = False
                Exit Function
            End If
            Dim row As System.Data.DataRow = Nothing
            row = dataSetSetting.Tables(name).Rows.Find(Setting)
            If row IsNot Nothing Then
                Exist = True
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Setting through any indexer ends in setItem, which writes the file and the PLC on every
    ''' assignment.
    ''' </summary>
    Default Public Property item(ByVal setting As String) As String
        Get
            Return getItem(setting)
        End Get
        Set(ByVal Value As String)
            setItem(setting, Value)
        End Set
    End Property
    ''' <summary>
    ''' help is used only on set, and only replaces the stored help when it is non-empty.
    ''' </summary>
    Default Public Property item(ByVal setting As String, ByVal help As String) As String
        Get
            Return getItem(setting)
        End Get
        Set(ByVal Value As String)
            setItem(setting, Value, help)
        End Set
    End Property
    Default Public Property item(ByVal setting As String, ByVal help As String, ByVal favorite As String) As String
        Get
            Return getItem(setting)
        End Get
        Set(ByVal Value As String)
            setItem(setting, Value, help, favorite)
        End Set
    End Property
    ''' <summary>
    ''' Returns "" for an empty name or a missing row and never creates a row.
    ''' </summary>
    Private Function getItem(ByVal Setting As String) As String
        getItem = ""
        Try
            If Setting = "" Then
                getItem = ""
                Exit Function
            End If
            Dim row As System.Data.DataRow = Nothing
            row = dataSetSetting.Tables(name).Rows.Find(Setting)
            If Not row Is Nothing Then
                getItem = CStr(row.Item("Value").ToString)
                Try
                    ' Names of four characters or less are compared whole; longer ones by their
                    ' last four upper-case characters, so "LogFile", "ExportPfad" and "Datei" all
                    ' count as path settings.
                    Dim ext As String = Setting.ToUpper
                    If ext.Length > 4 Then
                        ext = ext.Substring(Len(ext) - 4)
                    End If
                    If ext <> "FILE" And ext <> "ATEI" And ext <> "PATH" And ext <> "PFAD" Then
                    Else
                        If getItem <> "" Then
                            ' Here the placeholder is matched in exact case only, unlike add.
                            If getItem = "#AppPath#" Then getItem = appPath
                            ' A value with no drive colon that is not a UNC path is taken as
                            ' relative: with appPath "C:\Prog", "Logs\a.txt" becomes
                            ' "C:\Prog\Logs\a.txt".
                            If getItem.Contains(":") = False Then
                                If getItem.StartsWith("\\") = False Then
                                    getItem = appPath & "\" & getItem
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Recorded only when the row exists.
                    If Not colKey.Contains(Setting) Then
                        colKey.Add(Setting, Setting)
                    End If
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Helptext and Favorite read their column without recording the name in colKey and return ""
    ''' when there is no row.
    ''' </summary>
    Public Function Helptext(ByVal Setting As String) As String
        Helptext = ""
        Try
            If Setting = "" Then
                Helptext = ""
                Exit Function
            End If
            Dim row As System.Data.DataRow = Nothing
            row = dataSetSetting.Tables(name).Rows.Find(Setting)
            If Not row Is Nothing Then
                Helptext = CStr(row.Item("Help").ToString)
            End If
        Catch ex As Exception

        End Try

    End Function
    Public Function Favorite(ByVal Setting As String) As String
        Favorite = ""
        Try
            If Setting = "" Then
                Favorite = ""
                Exit Function
            End If
            Dim row As System.Data.DataRow = Nothing
            row = dataSetSetting.Tables(name).Rows.Find(Setting)
            If Not row Is Nothing Then
                Favorite = CStr(row.Item("Favorite").ToString)
            End If
        Catch ex As Exception

        End Try

    End Function
    Private Function setItem(ByVal Setting As String, ByVal value As String, Optional ByVal help As String = "", Optional ByVal fav As String = "") As Long
        setItem = Nothing
        Try
            If Setting = "" Then
                setItem = 1
                Exit Function
            End If
            Try
                ' Recorded before the lookup, so a name that add creates below is kept by
                ' Reorganize too.
                If Not colKey.Contains(Setting) Then
                    colKey.Add(Setting, Setting)
                End If
            Catch ex As Exception

            End Try
            Dim row As System.Data.DataRow = Nothing
            row = dataSetSetting.Tables(name).Rows.Find(Setting)
            Try
                Dim ext As String = Setting.ToUpper
                If ext.Length > 4 Then
                    ext = ext.Substring(Len(ext) - 4)
                End If
                If ext <> "FILE" And ext <> "ATEI" And ext <> "PATH" And ext <> "PFAD" Then
                Else
                    ' Only absolute values are shortened, case-insensitively: exactly appPath
                    ' becomes "#AppPath#"; with appPath "C:\Prog", "c:\prog\Logs\a.txt" (18 > 8
                    ' characters, starts with "C:\PROG\") becomes "Logs\a.txt".
                    If value.Contains(":") Then
                        If value.ToUpper = appPath.ToUpper Then
                            value = "#AppPath#"
                        End If

                        If value.Length > appPath.Length + 1 Then
                            If value.ToUpper.StartsWith(appPath.ToUpper & "\") Then
                                value = value.Remove(0, appPath.Length + 1)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            If Not row Is Nothing Then
                row.Item("Value") = value
                ' Empty help or fav arguments leave the stored text unchanged.
                If help <> "" Then
                    row.Item("Help") = help
                End If
                If fav <> "" Then
                    row.Item("Favorite") = fav
                End If
                Save()
            Else
                ' add creates the row and saves; a favorite then needs the row looked up again and
                ' a second save.
                Me.add(Setting, value, help)
                If fav <> "" Then
                    row = dataSetSetting.Tables(name).Rows.Find(Setting)
                    If Not row Is Nothing Then
                        row.Item("Favorite") = fav
                        Save()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns the stored value when the row exists, otherwise defaultValue.
    ''' </summary>
    Public Function add(ByVal setting As String, ByVal defaultValue As String) As String
        add = defaultValue
        Try
            add = add(setting, defaultValue, "")
        Catch ex As Exception
            add = defaultValue
        End Try
    End Function
    ''' <summary>
    ''' Creates the row with defaultValue if absent, otherwise fills in missing help and returns the
    ''' stored value; each change is written to disk at once.
    ''' </summary>
    Public Function add(ByVal setting As String, ByVal defaultValue As String, ByVal help As String) As String
        Try
            If Not colKey.Contains(setting) Then
                colKey.Add(setting, setting)
            End If
        Catch ex As Exception

        End Try
        add = defaultValue
        Try
            If setting = "" Then
                add = defaultValue
                Exit Function
            End If
            Dim row As System.Data.DataRow = Nothing

            row = dataSetSetting.Tables(name).Rows.Find(setting)
            ' For a new row the return value stays the argument as passed, because add was
            ' assigned before defaultValue is shortened below.
            If row Is Nothing Then
                row = dataSetSetting.Tables(name).NewRow()

                Try
                    Dim ext As String = setting.ToUpper
                    If ext.Length > 4 Then
                        ext = ext.Substring(Len(ext) - 4)
                    End If
                    If ext <> "FILE" And ext <> "ATEI" And ext <> "PATH" And ext <> "PFAD" Then
                    Else
                        If defaultValue.Contains(":") Then
                            If defaultValue.ToUpper = appPath.ToUpper Then
                                defaultValue = "#AppPath#"
                            End If

                            If defaultValue.Length > appPath.Length + 1 Then
                                If defaultValue.ToUpper.StartsWith(appPath.ToUpper & "\") Then
                                    defaultValue = defaultValue.Remove(0, appPath.Length + 1)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                row.Item("Setting") = setting
                row.Item("Value") = defaultValue
                If help <> "" Then row.Item("Help") = help
                dataSetSetting.Tables(name).Rows.Add(row)
                Save()
            Else
                ' Help is only filled in when the stored help is empty, so existing help text is
                ' never replaced here.
                Try
                    If help <> "" Then
                        Dim erg = row.Item("Help").ToString
                        If erg = "" Then
                            row.Item("Help") = help 'nachtragen
                            Try
                                Save()
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch exx As Exception
                    ' If reading the stored help fails, the new help is written anyway.
                    Try
                        row.Item("Help") = help 'nachtragen
                        Try
                            Save()
                        Catch ex As Exception

                        End Try
                    Catch ex6 As Exception

                    End Try

                End Try
                ' The stored value is expanded as in getItem, except that "#AppPath#" is matched
                ' case-insensitively here.
                add = CStr(row.Item("Value").ToString)
                Try
                    Dim ext As String = setting.ToUpper
                    If ext.Length > 4 Then
                        ext = ext.Substring(Len(ext) - 4)
                    End If
                    If ext <> "FILE" And ext <> "ATEI" And ext <> "PATH" And ext <> "PFAD" Then
                    Else
                        If add <> "" Then
                            If add.ToUpper = "#AppPath#".ToUpper Then add = appPath
                            If add.Contains(":") = False Then
                                If add.StartsWith("\\") = False Then
                                    add = appPath & "\" & add
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            add = defaultValue
        End Try
    End Function
    ''' <summary>
    ''' Deletes rows whose names are not in colKey, rebuilds the table in colKey order, saves with
    ''' the SettingsSaved event and, for ProjectSettings, passes a changed FunctionButtonStyle to
    ''' cBuild.
    ''' </summary>
    Public Function Reorganize() As Long
        Dim erg As Boolean = False
        Dim newFktLayout As Integer = 0

        Reorganize = Nothing
        Try
            Dim row As System.Data.DataRow
            ' Clone copies the columns and key but no rows.
            Dim nTable As DataTable = dataSetSetting.Tables(name).Clone 'kopie erstellen
            Dim key As String
            Dim index As Integer = 1
            ' Removing a row invalidates the For Each enumerator, so each removal jumps to
            ' nextItem and restarts from the first row; Exit Do is reached only after a pass that
            ' removes nothing.
            Do
                For Each row In dataSetSetting.Tables(name).Rows
                    key = row.Item("Setting").ToString
                    If Not colKey.Contains(key) Then
                        dataSetSetting.Tables(name).Rows.Remove(row)
                        GoTo nextItem
                    Else
                        If name = "ProjectSettings" Then
                            If erg = False Then
                                If key = "FunctionButtonStyle" Then
                                    If row.Item("Value") IsNot Nothing Then
                                        If row.Item("Value").ToString.Length > 0 Then
                                            ' CInt throws on a non-numeric value, which ends the
                                            ' whole reorganisation through the outer Catch before
                                            ' the save below still runs.
                                            If cBuild.fktButtonStyle <> CInt(row.Item("Value").ToString) Then
                                                erg = True
                                                newFktLayout = CInt(row.Item("Value").ToString)
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                Next
                Exit Do
nextItem:
            Loop

            ' Rows are copied in colKey order and renumbered from 0, which sets the order of the
            ' saved file.
            index = 0
            For Each key In colKey
                row = Nothing
                row = dataSetSetting.Tables(name).Rows.Find(key)
                If Not row Is Nothing Then
                    row.Item("index") = index
                    index = index + 1
                    nTable.Rows.Add(row.ItemArray)
                End If
            Next
            ' colKey can hold names with no row (setItem and add record before any row exists),
            ' and then the pruned original table is kept in its old order.
            If nTable.Rows.Count = colKey.Count Then
                dataSetSetting.Tables.Remove(name)
                dataSetSetting.Tables.Add(nTable)
            End If

        Catch ex As Exception

        End Try
        Try
            ' erg is only set when the stored style differs from cBuild.fktButtonStyle, so the
            ' style change fires once with the new value.
            Save(True)
            If erg = True Then
                cBuild.fireChangeStyle(newFktLayout)
            End If
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Pushes the settings to the PLC on request; with an empty XPath it asks for one, stores and
    ''' saves it, then loops to push again, and an empty answer ends the loop.
    ''' </summary>
    Public Function write() As Long
        write = Nothing

        Try
            Dim sStr As String
            Dim dataSet2Plc As DataSet
            Try
                ' Nothing is written while cXMLDataSvr is not set.
                If cXMLDataSvr Is Nothing Then Exit Function
            Catch ex As Exception

            End Try
            Try
                Do
                    dataSet2Plc = Me.DataSource

                    If dataSet2Plc.Tables.Contains("dataentry") = False Then Exit Do
                    If dataSet2Plc.Tables.Contains("PLC") = False Then Exit Do
                    If dataSet2Plc.Tables("PLC").Columns.Contains("XPath") = False Then Exit Do
                    Dim path As String = dataSet2Plc.Tables("PLC").Rows(0).Item("XPath").ToString
                    If path <> "" Then
                        sStr = dataSet2Plc.GetXml
                        ' The whole DataSet XML is sent with "/dataentry" as root; with
                        ' externKonfig true nothing is sent.
                        If Not externKonfig Then cXMLDataSvr.WriteXmlToSymbol(settingADSAmsNetId, plcRuntime, path, sStr, "/dataentry", True)
                        Exit Do
                    Else
                        path = ""
                        path = InputBox("PLC-Name")
                        If path = "" Then Exit Do
                        dataSet2Plc.Tables("PLC").Rows(0).Item("XPath") = path
                        Me.Save()
                    End If
                Loop
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error write Settings to PLC (WriteXmlToSymbol): ", True)
            End Try
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Same push as write but with no prompt: an empty XPath or a missing table or column means
    ''' nothing is sent.
    ''' </summary>
    Friend Function writeToPlc() As Long
        writeToPlc = Nothing

        Try
            Dim sStr As String
            Dim dataSet2Plc As DataSet
            Try
                dataSet2Plc = Me.DataSource
                If dataSet2Plc.Tables.Contains("dataentry") Then
                    If dataSet2Plc.Tables.Contains("PLC") Then
                        If dataSet2Plc.Tables("PLC").Columns.Contains("XPath") Then
                            Dim path As String = dataSet2Plc.Tables("PLC").Rows(0).Item("XPath").ToString
                            If path <> "" Then
                                sStr = dataSet2Plc.GetXml
                                If Not externKonfig Then cXMLDataSvr.WriteXmlToSymbol(settingADSAmsNetId, plcRuntime, path, sStr, "/dataentry", True)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error write Settings to PLC (WriteToPlc): ", True)
            End Try
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Rereads the file into a new DataSet and raises SettingsSaved so listeners refresh; colKey is
    ''' kept, so earlier use still counts for Reorganize.
    ''' </summary>
    Friend Function Reload() As Long
        Reload = Nothing
        Try
            loadSettings()
        Catch ex As Exception

        End Try
        Try
            RaiseEvent SettingsSaved()
        Catch ex As Exception

        End Try


    End Function
End Class
