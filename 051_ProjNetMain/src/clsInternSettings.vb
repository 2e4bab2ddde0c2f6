' Keeps named string settings in one table of a DataSet that is read from and written to an XML
' file. The file is read lazily: the first call to Exist, item or add runs loadDS, which loads
' once per instance. Loading creates the table, its Setting and Value columns and the Setting
' primary key where missing, and writes a new file when none exists. Lookups go through that key;
' for settings whose name ends in FILE, values under appPath are stored relative to it and
' expanded again on read. Changes only set flagSave; Save or close writes the XML.
Imports System.Data


Class clsInternSettings
    'Speichern und Anzeigen von Einstellungen als datagrid
    'in datei names "projname".stg
    'durch neuanlage aller abstürzende settings loschen

    Private ds As Data.DataSet
    ''' <summary>
    ''' Name of the settings table inside ds, also returned by ToString and DataMember.
    ''' </summary>
    Private name As String
    Private file As String
    ''' <summary>
    ''' True once loading was tried, even if it failed, so loadDS reads the file at most once per
    ''' instance.
    ''' </summary>
    Private load As Boolean
    ''' <summary>
    ''' Set when a row is added or changed; saveSettings clears it before writing, whether or not
    ''' the write succeeds.
    ''' </summary>
    Private flagSave As Boolean

    Public Overrides Function ToString() As String
        Return name
    End Function

    ''' <summary>
    ''' Only stores the names; the file is not touched until a setting is first accessed.
    ''' </summary>
    Sub New(SettingsName As String, filename As String)
        Try
            file = filename
            name = SettingsName
            load = False
        Catch ex As Exception
        End Try
        ' appPath is set only while still empty, so an earlier value is kept; it is the base for
        ' relative FILE settings.
        If appPath = "" Then
            appPath = Application.StartupPath
        End If
    End Sub

    ''' <summary>
    ''' Writes pending changes and empties ds; on an instance never loaded ds is Nothing and the
    ''' resulting error is caught here.
    ''' </summary>
    Public Sub close()
        Try
            If flagSave Then
                saveSettings()
            End If
            ds.Clear()
        Catch ex As Exception

        End Try
    End Sub

    Private Function loadSettings() As Long
        Dim functionReturnValue As Long = 0
        Try
            ds = New Data.DataSet
            ds.DataSetName = "dataentry"
            If System.IO.File.Exists(file) Then
                ' ReadXml infers the table from the file; createDataset then adds whatever the
                ' file lacks. If the file holds the same Setting twice, setting the key throws,
                ' the error is shown and the table stays without a key, so every later Find fails
                ' and the accessors return their defaults.
                ds.ReadXml(file)
                ds = createDataset(name)
            Else
                ' No file yet: an empty table is created and written at once, so the file exists
                ' after the first access.
                ds = createDataset(name)
                ds.WriteXml(file)
            End If
        Catch ex As Exception
            ' Reached when reading or the first write fails: the table is completed on the current
            ' ds and the file is overwritten with it; if this write fails too, the error goes on
            ' to loadDS.
            ds = createDataset(name)
            ds.WriteXml(file)
        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Returns 1 in every case; write errors are only reported through cLog.
    ''' </summary>
    Private Function saveSettings() As Long
        Dim functionReturnValue As Long = 1


        flagSave = False
        ' Before any load ds holds nothing from the file, so the file is left as it is.
        If Not load Then Return functionReturnValue
        Try
            ds.WriteXml(file)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "SaveSettings:" & file, True)
        End Try


        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Makes sure ds has a table of this name with Setting and Value columns and Setting as primary
    ''' key; existing tables and columns are reused and the same ds object is returned.
    ''' </summary>
    Private Function createDataset(table As String) As DataSet
        Dim dt As Data.DataTable
        Dim cn As DataColumn
        Dim key(0) As DataColumn
        If ds Is Nothing Then
            ds = New DataSet
            ds.DataSetName = table
        End If
        Try

            If Not ds.Tables.Contains(table) Then
                dt = New Data.DataTable(table)
                ds.Tables.Add(dt)
            Else
                dt = ds.Tables(table)
            End If

            If Not dt.Columns.Contains("Setting") Then
                cn = New DataColumn("Setting")
                dt.Columns.Add(cn)
                key(0) = cn
            Else
                key(0) = dt.Columns("setting")
            End If
            If Not dt.Columns.Contains("Value") Then
                cn = New DataColumn("Value")
                dt.Columns.Add(cn)
            End If
            ' Rows.Find in the accessors needs this key and throws without it.
            dt.PrimaryKey = key

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Return ds
    End Function


    ''' <summary>
    ''' Writes whenever the settings were loaded, even without changes; always returns 0.
    ''' </summary>
    Friend Function Save() As Long
        Dim functionReturnValue As Long = 0
        saveSettings()
        Return functionReturnValue

    End Function

    Friend Function DataSource() As DataSet
        Return ds
    End Function

    Friend Function DataMember() As String
        DataMember = name
    End Function

    Public Sub Edit()
        Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads on first use; an empty name or any error gives False.
    ''' </summary>
    Public Function Exist(Setting As String) As Boolean
        Dim dr As DataRow
        Dim functionReturnValue As Boolean = False

        Try
            loadDS()

            If Setting = "" Then
                functionReturnValue = False
                Return functionReturnValue
            End If
            dr = Nothing

            dr = ds.Tables(name).Rows.Find(Setting)
            If Not dr Is Nothing Then
                functionReturnValue = True
            End If
        Catch ex As Exception

        End Try


        Return functionReturnValue

    End Function
    ''' <summary>
    ''' Default property, so settings("X") reads or writes a setting; reading a missing one gives ""
    ''' and writing a missing one adds it.
    ''' </summary>
    Default Public Property item(setting As String) As String
        Get
            Return getItem(setting)
        End Get
        Set(ByVal value As String)
            setItem(setting, value)
        End Set
    End Property
    Private Function getItem(Setting As String) As String
        Dim dr As DataRow
        Dim functionReturnValue As String = ""

        Try
            loadDS()

            If Setting = "" Then
                functionReturnValue = ""
                Return functionReturnValue
            End If

            dr = Nothing

            dr = ds.Tables(name).Rows.Find(Setting)
            If Not dr Is Nothing Then
                functionReturnValue = dr("Value").ToString
                ' Example with appPath "C:\Prog": a stored "cfg\a.xml" under "LogFile" returns
                ' "C:\Prog\cfg\a.xml", while "D:\a.xml" contains ":" and is returned as stored.
                If Setting.ToUpper.EndsWith("FILE") Then
                    If Not functionReturnValue.Contains(":") Then

                        functionReturnValue = appPath & "\" & functionReturnValue
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        Return functionReturnValue

    End Function

    ''' <summary>
    ''' Returns 1 for an empty name, else 0; the change stays in memory until Save or close.
    ''' </summary>
    Private Function setItem(Setting As String, value As String) As Long
        Dim dr As DataRow
        Dim functionReturnValue As Long = 0

        Try
            loadDS()

            If Setting = "" Then
                functionReturnValue = 1
                Return functionReturnValue
            End If

            dr = Nothing

            dr = ds.Tables(name).Rows.Find(Setting)
            Try
                ' Drops appPath and the following separator, e.g. "C:\Prog\cfg\a.xml" becomes
                ' "cfg\a.xml". The prefix test ignores case. A value equal to appPath is stored
                ' unchanged.
                If Setting.ToUpper.EndsWith("FILE") Then
                    If value.Contains(":") Then
                        If value.ToUpper.StartsWith(appPath.ToUpper & "\") Then
                            value = value.Remove(0, appPath.Length + 1)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            If Not dr Is Nothing Then
                dr("Value") = value
                flagSave = True
            Else
                ' A missing setting goes through add, which stores it and sets flagSave; add's own
                ' shortening leaves the already handled value as it is.
                add(Setting, value)
            End If
        Catch ex As Exception

        End Try


        Return functionReturnValue

    End Function

    ''' <summary>
    ''' Works as get-or-create: an existing setting is returned as stored (expanded for FILE names)
    ''' and the default is ignored; a missing one is added with the default. For a new FILE setting
    ''' the caller gets the default as passed, e.g. "C:\Prog\cfg\a.xml", while the row holds
    ''' "cfg\a.xml".
    ''' </summary>
    Public Function add(setting As String, defaultValue As String) As String
        Dim dr As DataRow
        Dim functionReturnValue As String = defaultValue

        Try
            loadDS()

            ' An empty name stores nothing and just gives back the default.
            If setting = "" Then
                functionReturnValue = defaultValue
                Return functionReturnValue
            End If

            dr = Nothing

            dr = ds.Tables(name).Rows.Find(setting)
            If dr Is Nothing Then
                dr = ds.Tables(name).NewRow
                Try
                    If setting.ToUpper.EndsWith("FILE") Then
                        If defaultValue.Contains(":") Then
                            If defaultValue.ToUpper.StartsWith(appPath.ToUpper & "\") Then

                                defaultValue = defaultValue.Remove(0, appPath.Length + 1)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                dr("Setting") = setting
                dr("Value") = defaultValue
                ds.Tables(name).Rows.Add(dr)
                flagSave = True

            Else
                functionReturnValue = dr("Value").ToString
                Try
                    If setting.ToUpper.EndsWith("FILE") Then
                        If Not functionReturnValue.Contains(":") Then

                            functionReturnValue = appPath & "\" & functionReturnValue
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Called at the start of every accessor; after the first call it returns at once.
    ''' </summary>
    Private Sub loadDS()
        If load Then Exit Sub
        Try
            Try
                ' loadSettings handles read errors itself. Only a failed rewrite gets here: the
                ' settings in ds are kept for this instance and written again by Save.
                loadSettings()
                load = True
            Catch ex As Exception
                ' Set here as well, so a failing load is not retried on every access.
                load = True
                cLog.msgBoxComm(ex, "LoadSettings:" & file, True)
            End Try
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub

End Class
