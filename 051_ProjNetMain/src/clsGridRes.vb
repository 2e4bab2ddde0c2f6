' Connects a C1 TrueDBGrid to per-grid settings and layout files stored under the application path
' in LangRes\Grid, and runs navigation, print and export commands for it. The constructor builds
' the file paths, works out the bound table from the grid's DataSource, loads settings, applies
' default formatting, loads saved grid values, registers with the owning clsFormRes, and then
' locks and optionally saves the grid. Each step sits in its own Try block, so a failure in one
' step does not stop the later ones. close reverses the setup: it checks the data source, closes
' the drop-down resources, unregisters the grid, saves, and then releases its references.
Imports System.Linq
Imports System.Collections.Generic
Imports C1.Win.C1TrueDBGrid
Imports system.reflection

Partial Public Class clsGridRes
    Public Event updateAfterTouchInput As updateAfterTouchInputEventHandler
    Public Event refreshGridAfterEdit As refreshGridAfterEditEventHandler
    Public Event cellDataChanged As cellDataChangedEventHandler
    Public Delegate Sub updateAfterTouchInputEventHandler(ByVal row As Integer, ByVal col As Integer)
    Public Delegate Sub refreshGridAfterEditEventHandler()
    Public Delegate Sub cellDataChangedEventHandler()
    Public calcValue As calcValueType = calcValueType.None
    ''' <summary>
    ''' Dirty flag for cell edits; it defaults to False.
    ''' </summary>
    Property cellValueChanged As Boolean = False  'Dirty Flag

    'TextSize and related
    Dim defFontSize As Single = 8
    ''' <summary>
    ''' The caption font defaults to the same 8-point size as the cell font.
    ''' </summary>
    Dim defCapFontSize As Single = 8
    Const constAddCap As Integer = 2
    Friend handleLangColExtern As Boolean      'Wird nicht in clsGridRes behandelt

    Dim frmMain As Form

    Dim editCol As Integer = -1
    Dim editRow As Integer = -1
    Dim editText As String = ""

    ''' <summary>
    ''' ds and lds are cleared and released in close, not earlier.
    ''' </summary>
    Dim ds As DataSet
    Dim lds As DataSet 'Layout DataSet
    Dim resName As String

    Dim flagSaveLayout As Boolean
    ''' <summary>
    ''' When set, the constructor calls Save and close calls saveSettings; saveLayout in close runs
    ''' regardless of this flag.
    ''' </summary>
    Dim flagSaveSettings As Boolean
    Dim flagAutoResizeFont As Boolean
    ''' <summary>
    ''' Set by the constructor to True only when the subdirectory is exactly "SystemRes".
    ''' </summary>
    Dim flagSysRes As Boolean = False 'Sonderfall für Systemgrid Spalteneinstellungen

    Dim cRes As clsFormRes
    Dim table As String
    Dim sourceDs As DataSet
    Dim tab As DataTable
    Dim view As DataView
    Dim subDir As String
    Dim resFileName As String
    Dim resLayoutFileName As String
    Dim clsdg As clsGridDropDownRes
    ''' <summary>
    ''' close casts each item to clsGridDropDownRes, closes it, and skips Nothing entries.
    ''' </summary>
    Dim colClsDG As New Collection
    Dim colLangCol As New Collection
    ''' <summary>
    ''' Keyed by drop-down name; adding a name that already exists replaces the earlier entry.
    ''' </summary>
    Friend dicGridDropDownRes As Dictionary(Of String, clsGridDropDownRes)

    Public Overrides Function ToString() As String
        Return resName
    End Function

    Public Sub New(ByVal cResource As clsFormRes, ByVal frm As Form, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid,
                   ByVal SettingsName As String, ByVal subDirectory As String, Optional ByVal handleLangColAutom As Boolean = True,
                   Optional ByVal autoResizeFont As Boolean = True)

        ' Path example: for appPath C:\App, an empty subDirectory and SettingsName Orders, this
        ' builds C:\App\LangRes\Grid\SubDir\Orders.xgrd and
        ' C:\App\LangRes\Grid\SubDir\Layout\Orders.xlay.
        Try
            resName = SettingsName
            subDir = subDirectory
            handleLangColExtern = Not handleLangColAutom 'Wird in clsGridRes nur global gespeichert (an form weitergegeben und dort evtl. ausgewertet)
            flagAutoResizeFont = autoResizeFont
            If cResource Is Nothing Then
                'Whenever a grid is not in a frmMana which has a clsFormRes this branch becomes effective
            End If
            If appPath = "" Then
                appPath = Application.StartupPath
            End If
            If dicGridDropDownRes Is Nothing Then
                dicGridDropDownRes = New Dictionary(Of String, clsGridDropDownRes)
            End If

            resName = SettingsName
            frmMain = frm
            gridMain = grid
            cRes = cResource
            sourceDs = Nothing
            tab = Nothing
            subDir = subDirectory
            table = ""
            resFileName = appPath & "\LangRes\Grid\"
            resLayoutFileName = appPath & "\LangRes\Grid\Layout\"
            ' An empty subdirectory is replaced by "SubDir", so the next test always passes and
            ' the files always go into a per-subdirectory folder.
            If subDir = "" Then subDir = "SubDir"
            If subDir <> "" Then
                resFileName = resFileName & subDir & "\"
                ' The layout folder is nested inside the subdirectory folder, not placed beside
                ' it.
                resLayoutFileName = resFileName & "Layout\"
                Try
                    If Not IO.Directory.Exists(resFileName) Then
                        IO.Directory.CreateDirectory(resFileName)
                    End If
                    If Not IO.Directory.Exists(resLayoutFileName) Then
                        IO.Directory.CreateDirectory(resLayoutFileName)
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, True)
                End Try
            End If
            resFileName = resFileName & resName & ".xgrd"
            resLayoutFileName = resLayoutFileName & resName & ".xlay"
        Catch ex As Exception

        End Try
        ' The bound table is identified by the exact runtime type name. A subclass of DataSet or
        ' DataTable has a different name, matches no branch, and leaves table and tab unset.
        Try
            Dim t As Type
            If gridMain.DataSource IsNot Nothing Then 'Table und Datasource bestimmen aus dem Grid
                t = gridMain.DataSource.GetType()
                If t.Name = "DataSet" Then
                    table = gridMain.DataMember
                    sourceDs = gridMain.DataSource
                    tab = sourceDs.Tables(table)
                End If
                If t.Name = "DataTable" Then
                    table = gridMain.DataMember
                    tab = gridMain.DataSource
                    table = tab.TableName
                End If
                If t.Name = "DataView" Then
                    table = gridMain.DataMember
                    view = gridMain.DataSource
                    tab = view.Table
                    table = tab.TableName
                End If
            End If

        Catch ex As Exception
        End Try

        Try
            ' Settings are loaded before the defaults below, because flagSaveSettings, which is
            ' tested at the end of the constructor, is set here or later.
            loadSettings()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        ' Grids in SystemRes only get pixel sizes and system defaults. All other grids first
        ' collect their language columns by column name and then get the normal defaults.
        Try
            'Grid Defaulteinstellungen
            If subDirectory <> "SystemRes" Then
                flagSysRes = False
                'Defaulteinstellung
                '2014.03.12 getLangColumns arbeitet mit Name muss also vor Init stehen, wird jetzt auch bei System grids ausgewertet!
                getLangColumns(gridMain) 'Statt Aufruf aus handleLang
                gridDefInit(gridMain)
            Else
                flagSysRes = True
                gridDefWidth(gridMain) 'Setzt nur die Spalten/Zeilen Größen in Pixel
                gridDefInitSystem(gridMain)
            End If
        Catch ex As Exception
        End Try
        Try 'Gespeicherte Grid-einstellungen Laden
            ' Saved grid values are loaded only after the default initialization has been applied.
            loadGridRes(gridMain, True)
        Catch ex As Exception

        End Try
        Try
            cRes.addGridRes(Me, resName) 'Eintragen im Kopfformular
        Catch ex As Exception
        End Try
        ' Only the first primary-key column is excluded from focus, so in a composite key the
        ' other key columns stay focusable.
        Try
            '18.02.2014 Primary Key vom Focus ausnehmen 
            If Not tab Is Nothing Then
                If tab.PrimaryKey.Count > 0 Then
                    Dim s As String = tab.PrimaryKey(0).ColumnName
                    If s <> "" Then gridMain.Splits(0).DisplayColumns(s).AllowFocus = False
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            lockGrid()
        Catch ex As Exception

        End Try
        Try
            If flagSaveSettings Then Save()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub close()
        Try 'Test nach Grid.Datasource = Nothing
            ' Runs while gridMain is still set, before the references are cleared below.
            Me.testDS()
        Catch ex As Exception

        End Try
        Try 'Dropdown-Resources
            Dim o As Object
            For Each o In colClsDG
                clsdg = o
                If Not clsdg Is Nothing Then
                    clsdg.close()
                    clsdg = Nothing
                End If
            Next
        Catch ex As Exception

        End Try
        Try 'Dropdown-Resources 
            ' The drop-downs are closed and unregistered before settings and layout are saved.
            For Each ocd As KeyValuePair(Of String, clsGridDropDownRes) In dicGridDropDownRes
                ocd.Value.close()
            Next
            dicGridDropDownRes.Clear()
            cRes.delGridRes(resName)
        Catch ex As Exception

        End Try
        Try 'Einstellungen Speichern
            If flagSaveSettings Then
                saveSettings()
            End If
            saveLayout()
        Catch ex As Exception
        End Try
        Try 'Datasets bereinigen
            ds.Clear()
            lds.Clear()
            ds = Nothing
            lds = Nothing
        Catch ex As Exception

        End Try

        Try
            tab = Nothing
            sourceDs = Nothing
            frmMain = Nothing
            gridMain = Nothing
            cRes = Nothing
            resName = ""
            table = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Compares the current data source with the table name recorded at construction and shows a
    ''' message when they differ. The local tab and view shadow the fields, so the stored state is
    ''' left unchanged.
    ''' </summary>
    Private Sub testDS()
        Try
            If gridMain Is Nothing Then Exit Sub
            If gridMain.DataSource IsNot Nothing Then 'Table und Datasource bestimmen aus dem Grid
                Dim t As Type = gridMain.DataSource.GetType()
                Try
                    If t.Name = "DataSet" Then
                        If table <> gridMain.DataMember Then
                            cLog.msgBoxComm("Close clsGridRes: DataSource changed ! " & resName)
                        End If
                    End If
                    If t.Name = "DataTable" Then
                        Dim tab As DataTable
                        tab = gridMain.DataSource
                        If table <> tab.TableName Then
                            cLog.msgBoxComm("Close clsGridRes: DataSource changed ! " & resName)
                        End If
                    End If
                    If t.Name = "DataView" Then
                        Dim view As DataView
                        Dim tab As DataTable
                        view = gridMain.DataSource
                        tab = view.Table
                        If table <> tab.TableName Then
                            cLog.msgBoxComm("Close clsGridRes: DataSource changed ! " & resName)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ContainsKey returns a Boolean, and comparing it with 0 is true when the key is absent,
    ''' because False converts to 0. An existing entry is removed and then re-added, so the newest
    ''' resource wins.
    ''' </summary>
    Friend Sub addGridDropDownRes(ByVal cRes As clsGridDropDownRes, ByVal Name As String)
        Try
            If dicGridDropDownRes.ContainsKey(Name) = 0 Then
                dicGridDropDownRes.Add(Name, cRes)
            Else
                dicGridDropDownRes.Remove(Name)
                dicGridDropDownRes.Add(Name, cRes)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    Friend Sub delGridDropDownRes(ByVal Name As String)
        Try
            ' True converts to -1 in Visual Basic, so this branch runs only when the key exists.
            If dicGridDropDownRes.ContainsKey(Name) = -1 Then
                dicGridDropDownRes.Remove(Name)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the command's sub-function name, and names not listed are ignored. Each move
    ''' command focuses the grid before changing the row.
    ''' </summary>
    Friend Sub doGridfunc(ByVal e As clsFormRes.evUserFktArgs)
        Dim s As String
        Dim row As Integer
        Try
            s = e.subFktName
            Select Case s
                Case Is = "GridMovePageDown"
                    gridMain.Focus()
                    ' The target row is computed first. If the grid does not end up on exactly
                    ' that row after the assignment, the row is moved one further from where it
                    ' landed.
                    row = gridMain.Row + gridMain.VisibleRows
                    gridMain.Row = gridMain.Row + gridMain.VisibleRows
                    If row <> gridMain.Row Then
                        gridMain.Row = gridMain.Row + 1
                    End If
                Case Is = "GridMovePageUp"
                    gridMain.Focus()
                    ' Page-up example: with Row 15 and 10 visible rows the grid moves to row 5;
                    ' with Row 3 it moves to row 0 instead of a negative row.
                    If gridMain.Row >= gridMain.VisibleRows Then
                        gridMain.Row = gridMain.Row - gridMain.VisibleRows
                    Else
                        gridMain.Row = 0
                    End If
                Case Is = "GridMoveNext"
                    gridMain.Focus()
                    gridMain.Row = gridMain.Row + 1
                Case Is = "GridMovePrevius"
                    gridMain.Focus()
                    gridMain.Row = gridMain.Row - 1
                Case Is = "GridMoveFirst"
                    gridMain.Focus()
                    gridMain.MoveFirst()
                Case Is = "GridMoveLast"
                    gridMain.Focus()
                    gridMain.MoveLast()
                Case Is = "GridPrint"
                    printGrid()
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub printGrid()
        Try


            Dim f As Font
            Dim p As PrintInfo
            p = gridMain.PrintInfo
            ' Builds a new italic font that keeps the header font's name and size.
            f = New Font(p.PageHeaderStyle.Font.Name, p.PageHeaderStyle.Font.Size, FontStyle.Italic)
            p.PageHeaderStyle.Font = f
            ' The caption is the header by default; the branches below replace it with the bound
            ' table's name when the source type matches.
            p.PageHeader = gridMain.Caption
            Try
                Dim t As Type
                t = gridMain.DataSource.GetType()
                If t.Name = "DataSet" Then
                    Dim ds As DataSet
                    ds = gridMain.DataSource
                    ' Uses the table named by the DataMember, or the first table when it is empty.
                    If gridMain.DataMember <> "" Then
                        p.PageHeader = ds.Tables(gridMain.DataMember).TableName
                    Else
                        p.PageHeader = ds.Tables(0).TableName
                    End If
                End If
                If t.Name = "DataTable" Then
                    Dim tab As DataTable
                    tab = gridMain.DataSource
                    p.PageHeader = tab.TableName
                End If
                If t.Name = "DataView" Then
                    Dim view As DataView
                    view = gridMain.DataSource
                    p.PageHeader = view.Table.TableName
                End If
            Catch ex As Exception

            End Try



            p.RowCanSplit = True
            p.RepeatColumnHeaders = True
            p.PageFooter = "Page: \p"
            p.UseGridColors = True
            ' The print preview is shown only after all print options have been set.
            p.PrintPreview()
            p = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any export exception is swallowed without a message.
    ''' </summary>
    Friend Sub exportGrid()
        Try
            gridMain.ExportTo()
        Catch ex As Exception
        End Try
    End Sub
 
End Class
