Imports System.IO
Imports System.Xml
Imports C1.Win.C1TrueDBGrid
Imports projStyleIcons
Imports ProjNetMain
Imports Microsoft.Win32


Public Module modABTools

    Const APPL_VERSION As String = "1.0.2.0"


    ''' <summary>
    ''' Distinct powers of two, so both flags can be held in one Integer and tested separately with
    ''' And.
    ''' </summary>
    Public Const BITCODE_FIRSTSTART As Integer = 1
    Public Const BITCODE_RELOAD As Integer = 2

    '------------------------------------------------------
    ' G L O B A L E    V A R I A B L E N
    '------------------------------------------------------

#Region "Public Variables and Constance"

    '----------- Section ---------------------
    Public Const SNAME_PROJECTSETTINGS As String = "ProjectSettings"
    ''' <summary>
    ''' Section names handed to getSettings on clsAppData or clsConnBuilder; SNAME_PROJECTSETTINGS
    ''' is the section that HasChanged, the VisuInBeckhoffstyle overloads and
    ''' changeSettingsToColorSchema read and write.
    ''' </summary>
    Public Const SNAME_MAIN As String = "MainFormSettings"
    Public Const SNAME_MACHINE As String = "MachineSettings"
    Public Const SNAME_OPTI As String = "Optimierung"
    Public Const SNAME_PROFIL As String = "Profildaten~Allgemein"
    Public Const SNAME_BDEBDA As String = "BDA-Settings"
    Public Const SNAME_NACHF As String = "Nachfertigung"

    '-----------------------------------
    Public Const RES_VB6DATAFMT As String = "VB6-Dataformat"
    ''' <summary>
    ''' Keys looked up in sections other than ProjectSettings; changeSettingsToColorSchema
    ''' overwrites them only where a section already contains the key, so it never adds them to a
    ''' section that lacks them.
    ''' </summary>
    Public Const RES_DISPLCOLORSCHEMA As String = "DisplColorSchema"
    Public Const RES_GRIDALTROWCOLOR As String = "GridAlternatingRowColor"

    '- Einstellungen in den ProjectSettings.xse
    Public Const PRJRES_DEFCOLORCAPTION As String = "DefaultGridCaptionBackColor"
    ''' <summary>
    ''' Each base color key has a "2" partner holding the second gradient color. HasChanged reads
    ''' every pair into the matching DisplFormat fields, and changeSettingsToColorSchema writes them
    ''' back as signed ARGB integers in text form, the form HasChanged parses again.
    ''' </summary>
    Public Const PRJRES_DEFCOLOR2CAPTION As String = "DefaultGridCaptionBackColor2"
    Public Const PRJRES_DEFCOLORSPLITCAPTION As String = "DefaultGridSplitCaptionBackColor"
    Public Const PRJRES_DEFCOLOR2SPLITCAPTION As String = "DefaultGridSplitCaptionBackColor2"
    Public Const PRJRES_DEFCOLORCOLCAPTION As String = "DefaultGridHeaderBackColor"
    Public Const PRJRES_DEFCOLOR2COLCAPTION As String = "DefaultGridHeaderBackColor2"
    Public Const PRJRES_DEFCOLORHIGHLIGHTROW As String = "DefaultGridHighlightRowColor"
    Public Const PRJRES_DEFCOLOR2HIGHLIGHTROW As String = "DefaultGridHighlightRowColor2"
    Public Const PRJRES_DEFCOLORSELROW As String = "DefaultGridSelectedRowColor"
    Public Const PRJRES_DEFCOLOR2SELROW As String = "DefaultGridSelectedRowColor2"
    Public Const PRJRES_DEFCOLORSELCELL As String = "DefaultGridSelectedCellColor"
    Public Const PRJRES_DEFCOLOR2SELCELL As String = "DefaultGridSelectedCellColor2"
    Public Const PRJRES_DEFCOLORFILTERBAR As String = "DefaultGridFilterBarColor"
    Public Const PRJRES_DEFCOLOR2FILTERBAR As String = "DefaultGridFilterBarColor2"
    Public Const PRJRES_DEFCOLORALTERNATINGROWS As String = "DefaultGridAlternatingRowColor"
    Public Const PRJRES_GRIDDEFGRADIENTMODE As String = "DefaultGradientModeGrid"

    ''' <summary>
    ''' Row-height and font-size keys read by HasChanged: the fixed-row flag is parsed as a Boolean,
    ''' the two font sizes as whole numbers.
    ''' </summary>
    Public Const PRJRES_GRIDFIXROWHEIGHT As String = "FixedGridRowHeightOnOff"
    Public Const PRJRES_GRIDDEFFONTSIZE As String = "DefaultGridFontSize"
    Public Const PRJRES_GRIDMAXFONTSIZE As String = "MaxGridFontSize"

    ''' <summary>
    ''' Manual and error-priority colors are written only by changeSettingsToColorSchema, as signed
    ''' ARGB integers in text form; nothing in this module reads them back.
    ''' </summary>
    Public Const PRJRES_PLCMANUAL1COLOR As String = "PlcManual1Backcolor"
    Public Const PRJRES_PLCMANUAL2COLOR As String = "PlcManual2Backcolor"
    Public Const PRJRES_ERRPRIOR0COLOR As String = "ErrorPrior0Color"
    Public Const PRJRES_ERRPRIOR1COLOR As String = "ErrorPrior1Color"
    Public Const PRJRES_ERRPRIOR2COLOR As String = "ErrorPrior2Color"
    Public Const PRJRES_ERRPRIOR3COLOR As String = "ErrorPrior3Color"

    ''' <summary>
    ''' Menu icon size read by the VisuInBeckhoffstyle overloads when the button style matches; a
    ''' stored 0 there falls back to 48.
    ''' </summary>
    Public Const PRJRES_MNUIMAGEMINSIZE As String = "MenuImageMinSize"

    ''' <summary>
    ''' FUNCBTNSTYLE is read into DisplFormat.FunctionKeyStyle by HasChanged; the label and button
    ''' colors are written by changeSettingsToColorSchema.
    ''' </summary>
    Public Const PRJRES_FUNCLBLCOLOR As String = "FunctionLabelBackColor"
    Public Const PRJRES_FUNCBTNCOLOR As String = "FunctionButtonBackColor"
    Public Const PRJRES_FUNCBTNSTYLE As String = "FunctionButtonStyle"

    ''' <summary>
    ''' Last folder searched by helpFile_GetFilePath. It already ends with a backslash, so file
    ''' names and language subfolders are appended to it directly.
    ''' </summary>
    Public Const BASE_HELPPATH As String = "C:\OrdnerTC\Solvaren\Help\"


    '----------- split - Character ----------
    Public SPLIT_CHARS() As Char = {";", ",", "-", "#"}
    ''' <summary>
    ''' SPLIT_CHARS above splits schema strings, user-right strings and font-size lists, so "1;2",
    ''' "1,2", "1-2" and "1#2" all give the same two parts; DATESPLIT_CHARS holds the date
    ''' separators.
    ''' </summary>
    Public DATESPLIT_CHARS() As Char = {".", "/", "-"}
    '----------- true-characters ------------
    Private TRUE_CHARS As String = "1YJOST"
    ''' <summary>
    ''' GetCheckedSettingParameter(String, Boolean) tests only the first upper-cased character of a
    ''' value against these two strings; a character found in neither yields the caller's default.
    ''' </summary>
    Private FALSE_CHARS As String = "0NF"
    '----------- GRID - Komponente -----------
    Public BaseGridDisplFormat As New DisplFormat


#End Region

    ''' <summary>
    ''' Holds the grid display defaults shared by the application: font limits, row-sizing mode,
    ''' gradient mode, function-key style and fifteen colors. HasChanged refreshes them from
    ''' ProjectSettings and reports whether anything moved, while Moduls keeps one pending-change
    ''' flag per registered module name. A module that calls HasChanged with its own name thus
    ''' learns once about a change seen during any earlier call, even a call made for another
    ''' module.
    ''' </summary>
    Public Class DisplFormat
        ''' <summary>
        ''' Font bounds in points; HasChanged updates FontMax only, and only to a positive value
        ''' that is not below FontMin.
        ''' </summary>
        Public FontMin As Single
        Public FontMax As Single
        Public DefFontSize As Single
        ''' <summary>
        ''' True keeps rows at a fixed height: Grid_SetToColorSchema then blocks row sizing, and
        ''' Grid_SetDiplayFont with a size string applies its sizes even without setValues.
        ''' </summary>
        Public FixedRowSize As Boolean
        ''' <summary>
        ''' Stored as a plain Integer and cast to GradientModeEnum by Grid_SetToColorSchema; zero
        ''' and positive values are accepted by HasChanged.
        ''' </summary>
        Public GradientMode As Integer
        Public FunctionKeyStyle As Integer

        ''' <summary>
        ''' Every color starts as the empty Color until HasChanged or GetDefaultColors fills it. The
        ''' fields are passed as the trailing fallback argument of getDataFromSchema wherever a grid
        ''' or settings file is colored from a schema.
        ''' </summary>
        Public DefaultGridCaptionColor As New Color
        Public DefaultGridCaptionColor2 As New Color
        Public DefaultGridSplitCaptionColor As New Color
        Public DefaultGridSplitCaptionColor2 As New Color
        Public DefaultGridColumnCaptionColor As New Color
        Public DefaultGridColumnCaptionColor2 As New Color
        Public DefaultGridHighlightRowColor As New Color
        Public DefaultGridHighlightRowColor2 As New Color
        Public DefaultGridSelectedRowColor As New Color
        Public DefaultGridSelectedRowColor2 As New Color
        Public DefaultGridSelectedCellColor As New Color
        Public DefaultGridSelectedCellColor2 As New Color
        Public DefaultGridFilterBarColor As New Color
        Public DefaultGridFilterBarColor2 As New Color
        Public DefaultGridAlternatingRowColor As New Color

        ''' <summary>
        ''' Becomes True at the end of a HasChanged run that got through its first key; AddModul
        ''' uses it so the settings are loaded once before the first module registers.
        ''' </summary>
        Public DataLoaded As Boolean

        ''' <summary>
        ''' Pending-change flag per module name. HasChanged sets it for every module when a change
        ''' is found and clears it for the module that asked.
        ''' </summary>
        Private Moduls As Dictionary(Of String, Boolean)

        ''' <summary>
        ''' Numeric defaults are fixed here (font 10 to 12, default size 11, gradient 4, key style
        ''' 0) before any setting is read; the colors stay empty until HasChanged or
        ''' GetDefaultColors runs.
        ''' </summary>
        Public Sub New()
            Try
                Me.FontMin = 10
                Me.FontMax = 12
                Me.DefFontSize = 11

                Me.FixedRowSize = True
                Me.GradientMode = 4
                Me.FunctionKeyStyle = 0

                Me.DataLoaded = False
                If Not (Me.Moduls Is Nothing) Then
                    Me.Moduls.Clear()
                End If

                ' A fresh dictionary means no module starts with a pending change.
                Me.Moduls = New Dictionary(Of String, Boolean)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Registers a module name with no pending change. The first registration triggers a
        ''' settings load, so later HasChanged calls compare against loaded values instead of the
        ''' constructor defaults. A name already registered is left alone, keeping whatever flag it
        ''' holds; errors are passed to the caller.
        ''' </summary>
        Public Sub AddModul(ByVal modulName As String)
            Try
                If Not (Me.DataLoaded) Then
                    Me.HasChanged()
                End If
                If Not (Me.Moduls.Keys.Contains(modulName)) Then
                    Me.Moduls.Add(modulName, False)
                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Re-reads every grid display value from ProjectSettings and returns True when at least
        ''' one differs from the stored one, updating it in place. With a registered modulName the
        ''' result is per module. Example with modules A and B: FontMax changes while A asks, so
        ''' both flags become True, A's is cleared and A gets True; B asks later with nothing new,
        ''' gets its stored True, and its flag is cleared.
        ''' </summary>
        Public Function HasChanged(Optional ByVal modulName As String = "") As Boolean
            Dim blnFlag As Boolean = False

            ' A new clsAppData per call; the ProjectSettings section is fetched through it again
            ' for each key.
            Dim curSetten As New clsAppData
            Dim vObj As Object

            Try
                ' The Integer default sends the text through the Integer parser, so a stored 15.5
                ' becomes 16 by rounding. This first read has no Try of its own: if it throws,
                ' every later key is skipped, DataLoaded is not set and the result is False. A
                ' value below FontMin, e.g. 8 with FontMin 10, is ignored.
                vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_GRIDMAXFONTSIZE), 16)
                If vObj > 0 AndAlso (vObj >= Me.FontMin) AndAlso (vObj <> Me.FontMax) Then
                    Me.FontMax = vObj
                    blnFlag = True
                End If

                ' Each later key has its own Try, so one unreadable key does not stop the others
                ' from being compared.
                Try
                    ' The Boolean default makes the text go through the TRUE_CHARS/FALSE_CHARS
                    ' rule; a missing value means False, i.e. rows may be resized.
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_GRIDFIXROWHEIGHT), False)
                    If vObj <> Me.FixedRowSize Then
                        Me.FixedRowSize = vObj
                        blnFlag = True
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Default 14 when the value is missing or not numeric; zero or negative values
                    ' are ignored, fractions are rounded to whole points.
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_GRIDDEFFONTSIZE), 14)
                    If vObj > 0 AndAlso (vObj <> Me.DefFontSize) Then
                        Me.DefFontSize = vObj
                        blnFlag = True
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Default 4; zero is accepted, negatives are ignored.
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_GRIDDEFGRADIENTMODE), 4)
                    If vObj >= 0 AndAlso (vObj <> Me.GradientMode) Then
                        Me.GradientMode = vObj
                        blnFlag = True
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Function-key style, default 0; only values of zero or more are taken.
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_FUNCBTNSTYLE), 0)
                    If vObj >= 0 AndAlso (vObj <> Me.FunctionKeyStyle) Then
                        Me.FunctionKeyStyle = vObj
                        blnFlag = True
                    End If
                Catch ex As Exception

                End Try

                ' Colors use the three-argument GetSettingParameter, so a stored 0, an empty or an
                ' unparsable value falls back to the named default color's ARGB;
                ' hasDefaultColorChanged then copies it in only if it differs.
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORCAPTION), _
                                               Color.SteelBlue.ToArgb, True)
                    ' Or rather than OrElse, so hasDefaultColorChanged still runs and updates its
                    ' field after an earlier key has already set the flag.
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridCaptionColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2CAPTION), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridCaptionColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORSPLITCAPTION), _
                                               Color.SkyBlue.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridSplitCaptionColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2SPLITCAPTION), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridSplitCaptionColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORCOLCAPTION), _
                                               Color.SkyBlue.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridColumnCaptionColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2COLCAPTION), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridColumnCaptionColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORHIGHLIGHTROW), _
                                               Color.LightBlue.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridHighlightRowColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2HIGHLIGHTROW), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridHighlightRowColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORSELROW), _
                                               Color.LightSkyBlue.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridSelectedRowColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2SELROW), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridSelectedRowColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORSELCELL), _
                                               Color.LightCyan.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridSelectedCellColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2SELCELL), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridSelectedCellColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORFILTERBAR), _
                                               Color.Yellow.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridFilterBarColor)
                Catch ex As Exception

                End Try
                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLOR2FILTERBAR), _
                                               Color.WhiteSmoke.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridFilterBarColor2)
                Catch ex As Exception

                End Try

                Try
                    vObj = GetSettingParameter(curSetten.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_DEFCOLORALTERNATINGROWS), _
                                               Color.LightCyan.ToArgb, True)
                    blnFlag = blnFlag Or Me.hasDefaultColorChanged(vObj, Me.DefaultGridAlternatingRowColor)
                Catch ex As Exception

                End Try

                ' Module bookkeeping runs only when modules exist and a name is given; a call
                ' without a name, as from AddModul, just reports the raw change.
                If Me.Moduls.Count > 0 AndAlso modulName.Length > 0 Then
                    If blnFlag Then
                        ' Any change marks every registered module as pending, including the
                        ' caller, whose flag is cleared again just below.
                        For ii As Integer = 0 To Me.Moduls.Keys.Count - 1
                            Me.Moduls.Item(Me.Moduls.Keys(ii)) = True
                        Next
                    Else
                        ' Nothing changed now, so the caller learns about a change recorded during
                        ' an earlier call for another module. A name never registered makes this
                        ' read throw; the outer Catch then returns False and DataLoaded is not set
                        ' on this call.
                        blnFlag = Me.Moduls.Item(modulName)
                    End If

                    ' The caller's flag is cleared after it was used; assigning Item for a name
                    ' not yet present adds that name to the dictionary.
                    Me.Moduls.Item(modulName) = False
                End If

                Me.DataLoaded = True
            Catch ex As Exception

            End Try
            Return blnFlag
        End Function

        ''' <summary>
        ''' Loads the built-in fallback colors into all fifteen fields without reading any setting;
        ''' they are the same colors HasChanged uses when a key is missing.
        ''' WriteSchemaToGlobalSettings calls it for the default schema, and the result is True once
        ''' every assignment has been attempted.
        ''' </summary>
        Public Function GetDefaultColors() As Boolean
            Dim blnFlag As Boolean = False
            Try

                Try
                    Me.hasDefaultColorChanged(Color.SteelBlue.ToArgb, Me.DefaultGridCaptionColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridCaptionColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.SkyBlue.ToArgb, Me.DefaultGridSplitCaptionColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridSplitCaptionColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.SkyBlue.ToArgb, Me.DefaultGridColumnCaptionColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridColumnCaptionColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.LightBlue.ToArgb, Me.DefaultGridHighlightRowColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridHighlightRowColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.LightSkyBlue.ToArgb, Me.DefaultGridSelectedRowColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridSelectedRowColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.LightCyan.ToArgb, Me.DefaultGridSelectedCellColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridSelectedCellColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.Yellow.ToArgb, Me.DefaultGridFilterBarColor)
                Catch ex As Exception

                End Try
                Try
                    Me.hasDefaultColorChanged(Color.WhiteSmoke.ToArgb, Me.DefaultGridFilterBarColor2)
                Catch ex As Exception

                End Try

                Try
                    Me.hasDefaultColorChanged(Color.LightCyan.ToArgb, Me.DefaultGridAlternatingRowColor)
                Catch ex As Exception

                End Try
                blnFlag = True
            Catch ex As Exception

            End Try
            Return blnFlag
        End Function

        ''' <summary>
        ''' Copies the ARGB integer in colorObj into defValue when it is nonzero and gives a
        ''' different color, returning True only then. A zero leaves defValue untouched. Because the
        ''' fields start as the empty Color, the first nonzero value after construction always
        ''' counts as a change.
        ''' </summary>
        Private Function hasDefaultColorChanged(ByVal colorObj As Object, ByRef defValue As Color) As Boolean
            Dim blnFlag As Boolean = False
            Try

                If colorObj <> 0 AndAlso Color.FromArgb(CInt(colorObj)) <> defValue Then
                    If colorObj = 0 Then
                        defValue = New Color
                    Else
                        defValue = Color.FromArgb(CInt(colorObj))
                    End If
                    blnFlag = True
                End If
            Catch ex As Exception

            End Try
            Return blnFlag
        End Function

    End Class

    '#################################################################################
    '# DB - Admin
    '#################################################################################


#Region "Datenbank-Abfragen"

    ''' <summary>
    ''' return constring
    ''' </summary>
    ''' <param name="dbPathWithFileName">database with filename</param>
    ''' <returns>string</returns>
    Public Function DB_GetConString(ByRef dbPathWithFileName As String, Optional ByVal useACE As Boolean = False) As String
        ' useACE selects the ACE 12.0 OLE DB provider, otherwise Jet 4.0; DB_AddToTableOrQuery
        ' always uses the Jet form. The path is inserted as given into the Data Source part.
        If useACE Then
            Return "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & dbPathWithFileName & ";Persist Security Info=False"
        Else
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPathWithFileName & ";Persist Security Info=False"
        End If

    End Function
    ''' <summary>
    ''' Liest eine bestehende Query aus der Datenbank
    ''' </summary>
    ''' <param name="queryName">Query Name</param>
    ''' <param name="con">connection</param>
    ''' <returns>Quer-Inhalt als string oder leerstring ""</returns>
    Public Function DB_GetQuery(ByVal queryName As String, ByVal con As System.Data.OleDb.OleDbConnection) As String
        ' Finds a stored view by case-insensitive name through the OLE DB schema table of views
        ' and returns its SQL text. No match or any error gives an empty string, which
        ' DB_AddToTableOrQuery takes as nothing to change.
        Dim tmpSql As String = ""
        Try

            ' alle views holen
            Dim viewTable As DataTable = con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, New Object() {Nothing, Nothing, Nothing})
            ' The three Nothing restrictions return every view in the database; the first name
            ' that matches wins.
            For Each row As DataRow In viewTable.Rows
                ' alle Views in der DB durchsuchen
                If row("TABLE_NAME").ToString.ToUpper = queryName.ToUpper Then
                    ' Query gefunden
                    tmpSql = row("VIEW_DEFINITION").ToString
                    Exit For
                End If
            Next
        Catch
        End Try

        Return tmpSql
    End Function


    ''' <summary>
    ''' Fügt ein Feld in die Tabelle in die Datenerbank, RetVal:-1=Error / 0=exist /1=OK
    ''' </summary>
    ''' <param name="pathDB">Pfad zur Datenbank im Dateisystem</param>
    ''' <param name="toDo">Typ - entweder ADDTOQUERY oder ADDTOTABLE</param>
    ''' <param name="addBase">name der Tabelle oder Query in welcher das Feld erweitert werden soll</param>
    ''' <param name="addColumn">Name das Feldes</param>
    ''' <param name="tblCTyp">Komplette definition des Feldes ==> z.B.: PROJEKT LONG</param>
    ''' <returns>0=Fehler,1=Ok,-1=vorhanden</returns>
    Public Function DB_AddToTableOrQuery(ByVal pathDB As String, ByVal toDo As String, ByVal addBase As String, ByVal addColumn As String, ByVal tblCTyp As String) As Integer
        Dim lRC As Integer = 0
        Try
            Dim DBconnection As New OleDb.OleDbConnection
            Dim DBCommand As New OleDb.OleDbCommand

            DBconnection.ConnectionString = DB_GetConString(pathDB)
            DBconnection.Open()
            DBCommand.Connection = DBconnection

            Try
                Select Case toDo
                    Case "ADDTOTABLE"
                        Try
                            ' Feld anlegen
                            DBCommand.CommandText = "ALTER TABLE " & addBase & " ADD " & addColumn & " " & tblCTyp
                            DBCommand.ExecuteNonQuery()
                            lRC = 1
                        Catch exC As OleDb.OleDbException
                            ' Assume failure, then look through every provider error for the one
                            ' native code this code treats as an existing column, which turns the
                            ' result into 0.
                            lRC = -1
                            For i As Integer = 0 To exC.Errors.Count - 1
                                If exC.Errors(i).NativeError = -539297252 Then
                                    ' Feld existiert schon
                                    lRC = 0
                                    Exit For
                                End If
                            Next

                        End Try
                    Case "ADDTOQUERY"
                        ' An empty definition, meaning the query was not found, leaves the result
                        ' 0. The presence test below is a plain substring search, so a column name
                        ' that appears anywhere in the SQL, even inside another name, counts as
                        ' present.
                        Dim qtxt As String = DB_GetQuery(addBase, DBconnection)
                        If qtxt.Length > 0 Then
                            ' prüfen ob das Feld noch nicht existiert
                            If InStr(qtxt.ToUpper, addColumn.ToUpper) = 0 Then
                                ' das FELD fehlt, daher dieses zur Query hinzufügen
                                qtxt = DB_SetFieldToSql(qtxt, addColumn)
                                Try
                                    ' zuerst temp prozedure anlegen, diese prüft ob query funktioniert
                                    Try
                                        ' Drops a tmpXXX left from an earlier run; when none
                                        ' exists the DROP throws and is ignored.
                                        DBCommand.CommandText = "DROP PROC tmpXXX"
                                        DBCommand.ExecuteNonQuery()
                                    Catch
                                    End Try
                                    ' The edited SQL is first compiled as the throwaway procedure
                                    ' tmpXXX. If this CREATE fails, control jumps past the real
                                    ' query, so the existing query is not dropped in favour of SQL
                                    ' that does not compile.
                                    DBCommand.CommandText = "CREATE PROC tmpXXX AS " & qtxt
                                    DBCommand.ExecuteNonQuery()
                                    DBCommand.CommandText = "DROP PROC tmpXXX"
                                    DBCommand.ExecuteNonQuery()
                                    Try
                                        Try
                                            ' The real query is replaced by dropping and
                                            ' recreating it under the same name. Only a successful
                                            ' recreate sets the result to 1; a failed drop is
                                            ' ignored because the name may not exist as a
                                            ' procedure.
                                            DBCommand.CommandText = "DROP PROC " & addBase
                                            DBCommand.ExecuteNonQuery()
                                        Catch
                                        End Try
                                        DBCommand.CommandText = "CREATE PROC " & addBase & " AS " & qtxt
                                        DBCommand.ExecuteNonQuery()
                                        lRC = 1
                                    Catch
                                    End Try
                                Catch
                                End Try
                            End If
                        End If
                End Select
            Catch
            End Try

            DBconnection.Close()
        Catch ex As Exception
            lRC = -1
        End Try
        Return lRC
    End Function

    ''' <summary>
    ''' Fügt ein Feld ans Ende vom SELECT-Statement an 
    ''' </summary>
    ''' <param name="querySQL">Quer-Statement als referenz</param>
    ''' <param name="fieldName">Feldname</param>
    ''' <returns>Geändertes Statement</returns>
    Public Function DB_SetFieldToSql(ByRef querySQL As String, ByRef fieldName As String) As String
        ' Inserts fieldName in front of the first FROM and right after the first GROUP BY, both
        ' found case-insensitively, then flattens CR LF to spaces. Example: "SELECT A FROM T GROUP
        ' BY A" with field QTY becomes "SELECT A , QTY FROM T GROUP BY QTY, A". If the name
        ' already occurs anywhere in the text, only the line-break flattening is done.
        Dim rFunc As String = querySQL
        Try
            Dim sql_txt As String = querySQL
            If fieldName.Length > 0 Then

                ' Positions are kept in Int16, so SQL longer than 32767 characters makes CShort
                ' throw; the Catch then returns the input unchanged, line breaks included.
                Dim i16 As Int16
                ' das FELD fehlt, daher dieses zur Query hinzufügen
                i16 = CShort(InStr(sql_txt.ToUpper, fieldName.ToUpper))
                If i16 = 0 Then
                    ' FROM vorhanden ?
                    i16 = CShort(InStr(sql_txt.ToUpper, "FROM"))
                    If i16 > 0 Then
                        ' InStr is 1-based and Insert 0-based, hence minus one: the text goes
                        ' directly in front of the F of FROM.
                        sql_txt = sql_txt.Insert(i16 - 1, ", " & fieldName & " ")
                    End If
                    ' GROUP BY vorhanden ?
                    i16 = CShort(InStr(sql_txt.ToUpper, "GROUP BY"))
                    If i16 > 0 Then
                        Dim tmptxt As String = sql_txt.Substring(i16 - 1, 8)
                        ' Replace acts on every occurrence of the matched GROUP BY text in its
                        ' original casing, not only on the first one found.
                        sql_txt = sql_txt.Replace(tmptxt, tmptxt & " " & fieldName & ", ")
                    End If
                End If
                rFunc = sql_txt.Replace(ControlChars.CrLf, " ")
            End If
        Catch
        End Try
        Return rFunc
    End Function

#End Region

#Region "Öffnen der Hilfedateien"

    ''' <summary>
    ''' this method opens the applications helpfile, if available
    ''' </summary>
    ''' <param name="applPath">application base path</param>
    ''' <param name="helpPath">help path</param>
    ''' <param name="helpParam">help parameters
    ''' [0] helpfilename
    ''' [1] helppage
    ''' [2] langcode</param>
    Public Sub HelpPage_Open(ByVal applPath As String, _
                             ByVal helpPath As String, _
                             Optional ByVal helpParam As String = "", _
                             Optional ByVal isoLangCode As String = "", _
                             Optional frm As Form = Nothing)
        ' Splits helpParam on "#" into file, page and language code, then picks the viewer. A
        ' helpPath that itself names a .chm or .pdf wins and the file part is ignored; otherwise
        ' the file part's extension decides, and a file part with neither extension opens nothing.
        ' Example: helpPath a folder and helpParam "manual.pdf#12#de" opens manual.pdf at page 12,
        ' also trying a "de" subfolder. isoLangCode is the application language tried after the
        ' one from helpParam.
        Try
            Dim tmp_param() As String
            Dim helpFile As String = ""
            Dim helpPage As String = ""
            Dim langCode As String = ""

            If Not (helpParam.Length = 0) Then
                tmp_param = helpParam.Split("#"c)
                If tmp_param.Length > 0 Then
                    helpFile = tmp_param(0).ToString
                    If tmp_param.Length >= 2 Then
                        helpPage = tmp_param(1).ToString
                        If tmp_param.Length >= 3 Then
                            langCode = tmp_param(2).ToString
                        End If
                    End If
                End If
            End If

            ' These are substring tests, so ".chm" anywhere in the path, including inside a folder
            ' name, selects the CHM branch.
            If InStr(helpPath.ToLower, ".chm") <> 0 Then
                ' die helpPath ist direkt eine Chm-Datei -> helpfile aufrufen
                helpFile_OpenAsChm(applPath, helpPath, "", helpPage, langCode, isoLangCode, frm)

            ElseIf InStr(helpPath.ToLower, ".pdf") <> 0 Then
                ' die helpPath ist direkt eine Pdf-Datei -> helpfile aufrufen
                helpFile_OpenAsPdf(applPath, helpPath, "", helpPage, langCode, isoLangCode)

            Else
                If helpFile.Length > 0 Then
                    ' helpfile angegeben
                    If InStr(helpFile.ToLower, ".chm") <> 0 Then
                        helpFile_OpenAsChm(applPath, helpPath, helpFile, helpPage, langCode, isoLangCode, frm)
                    ElseIf InStr(helpFile.ToLower, ".pdf") <> 0 Then
                        helpFile_OpenAsPdf(applPath, helpPath, helpFile, helpPage, langCode, isoLangCode)
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first existing file among candidate paths, or an empty string. With both
    ''' helpPath and helpFile it tries helpPath\file, helpPath\&lt;help language&gt;\file and
    ''' helpPath\&lt;app language&gt;\file. With only helpPath it tries helpPath itself. With only
    ''' helpFile it tries the same three forms under applPath\HELP and then under BASE_HELPPATH; an
    ''' empty language code skips its candidate, and both arguments empty give an empty string.
    ''' </summary>
    Private Function helpFile_GetFilePath(ByVal applPath As String, _
                                          ByVal helpPath As String, _
                                          ByVal helpFile As String, _
                                          ByVal isoLangCodeHelpFile As String, _
                                          ByVal isoLangCodeApp As String) As String
        helpFile_GetFilePath = ""
        Try
            Dim file_path As String = ""

            If helpFile.Length <> 0 AndAlso helpPath.Length <> 0 Then
                ' Schauen ob die Helpdatei in "helpPath" enthalten ist
                file_path = helpPath & "\" & helpFile
                ' Exit Try leaves with the path already in the function result, so the order of
                ' these checks is the search priority.
                If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try

                If isoLangCodeHelpFile.Length > 0 Then
                    ' Schauen ob die Helpdatei mit der Sprache in "helpPath" enthalten ist
                    file_path = helpPath & "\" & isoLangCodeHelpFile & "\" & helpFile
                    If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try
                End If

                If isoLangCodeApp.Length > 0 Then
                    ' Schauen ob die Helpdatei mit der Sprache von der App in "helpPath" enthalten ist
                    file_path = helpPath & "\" & isoLangCodeApp & "\" & helpFile
                    If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try
                End If

            ElseIf helpFile.Length = 0 AndAlso helpPath.Length <> 0 Then
                ' Schauen ob die Helpdatei ist 
                file_path = helpPath
                If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try

            ElseIf helpFile.Length <> 0 AndAlso helpPath.Length = 0 Then
                ' Schauen ob die Helpdatei in "<applPath>\Help" enthalten ist
                file_path = applPath & "\HELP\" & helpFile
                If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try

                If isoLangCodeHelpFile.Length > 0 Then
                    ' Schauen ob die Helpdatei mit der Sprache in "<applPath>\Help" enthalten ist
                    file_path = applPath & "\HELP\" & isoLangCodeHelpFile & "\" & helpFile
                    If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try
                End If

                If isoLangCodeApp.Length > 0 Then
                    ' Schauen ob die Helpdatei mit der Sprache von der App in "<applPath>\Help" enthalten ist
                    file_path = applPath & "\HELP\" & isoLangCodeApp & "\" & helpFile
                    If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try
                End If

                ' Einfach nach dem Helpfile im Systemverzeichnis suchen
                file_path = BASE_HELPPATH & helpFile
                If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try

                If isoLangCodeHelpFile.Length > 0 Then
                    ' Schauen ob die Helpdatei in der Sprache im Systemverzeichnis "BASE_HELPPATH" enthalten ist
                    file_path = BASE_HELPPATH & isoLangCodeHelpFile & "\" & helpFile
                    If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try
                End If

                If isoLangCodeApp.Length > 0 Then
                    ' Schauen ob die Helpdatei in der Sprache von der App im Systemverzeichnis "BASE_HELPPATH" enthalten ist
                    file_path = BASE_HELPPATH & isoLangCodeApp & "\" & helpFile
                    If File.Exists(file_path) Then helpFile_GetFilePath = file_path : Exit Try
                End If
            End If

        Catch
        End Try

    End Function

    ''' <summary>
    ''' An empty path from helpFile_GetFilePath opens nothing. The page text is passed as a keyword
    ''' for the CHM index, and frm becomes the parent of the help window.
    ''' </summary>
    Private Sub helpFile_OpenAsChm(ByVal applPath As String, _
                                   ByVal helpPath As String, _
                                   ByVal helpFile As String, _
                                   ByVal helpFilePage As String, _
                                   ByVal isoLangCodeHelpFile As String, _
                                   ByVal isoLangCodeApp As String, _
                                   ByVal frm As Form)
        Try
            Dim path As String = helpFile_GetFilePath(applPath, helpPath, helpFile, isoLangCodeHelpFile, isoLangCodeApp)

            If path.Length > 0 Then
                Help.ShowHelp(frm, path, HelpNavigator.KeywordIndex, helpFilePage)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub helpFile_OpenAsPdf(ByVal applPath As String, _
                                   ByVal helpPath As String, _
                                   ByVal helpFile As String, _
                                   ByVal helpFilePage As String, _
                                   ByVal isoLangCodeHelpFile As String, _
                                   ByVal isoLangCodeApp As String)
        Try
            Dim path As String = helpFile_GetFilePath(applPath, helpPath, helpFile, isoLangCodeHelpFile, isoLangCodeApp)

            If path.Length > 0 Then
                Dim prz As New Process
                ' The reader is started by executable name only, so it must be found through the
                ' system's application lookup. The page and view options travel in the /A
                ' argument; page 12 gives "...&page=12" followed by the quoted path.
                prz.StartInfo.FileName = "AcroRd32.exe"
                prz.StartInfo.Arguments = "/A zoom=75&navpanes=1&toolbar=0&page=" & helpFilePage & " """ & path & """"
                prz.Start()
                ' Dispose releases only this Process object's handle; the started reader keeps
                ' running.
                prz.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "MultiLanguage"

    ''' <summary>
    ''' setzt die Sprachinformationen der Anwendung
    ''' </summary>
    ''' <param name="cBase">appData clsAppData</param>
    ''' <param name="resTextArray">Array of resource texts to initialize the Global language</param>
    Public Sub MyResource_SetText(ByRef cBase As clsAppData, ByVal resTextArray() As String)
        ' Calls cBase.resStr once for each ID in array order and ignores the returned text. The
        ' first ID that throws ends the loop, so later IDs are not passed on.
        Try
            For i As Integer = 0 To resTextArray.Length - 1
                Try
                    cBase.resStr(resTextArray(i))
                Catch ex As Exception
                    Exit For
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' gibt den Text der Sprachinformation zurück
    ''' </summary>
    ''' <param name="cBase">appData clsAppData</param>
    ''' <param name="resTextArray">global array containing language text</param>
    ''' <param name="resTextID">ID of language text</param>
    ''' <param name="killPlural">extra text that is to be removed if needed</param>
    ''' <param name="defText">default text taken instead of language text if retrieving language text not successful</param>
    ''' <returns>language text of language text ID</returns>
    Public Function MyResource_GetText(ByRef cBase As clsAppData, ByVal resTextArray() As String, _
                                       ByVal resTextID As Integer, _
                                       Optional ByVal killPlural As String = Nothing, _
                                       Optional ByVal defText As String = "MyResMsgID: ") As String
        ' Looks up resTextArray(resTextID) through cBase.resStr. When killPlural is given, the
        ' text from the first "(" through the first ")" is replaced by killPlural; e.g. "file(s)
        ' deleted" gives "files deleted" with "s" and "file deleted" with "". An index outside the
        ' array or a failed lookup returns defText & "-MsgID: " & ID, e.g. "MyResMsgID: -MsgID:
        ' 7".
        Dim tmpStr As String
        Try
            tmpStr = cBase.resStr(resTextArray(resTextID))

            If Not (killPlural Is Nothing) Then
                ' Eventuelle Plural- Erweiterungen löschen
                With tmpStr
                    If .Contains("(") Then
                        If .Contains(")") Then
                            Dim p_start As Integer = .IndexOf("(")
                            Dim p_end As Integer = .IndexOf(")")
                            Try
                                ' Replace acts on every copy of the bracket span in the text. A
                                ' span that cannot be cut, such as one running past the end when
                                ' ")" comes before "(", throws and leaves the looked-up text
                                ' unchanged.
                                tmpStr = .Replace(.Substring(p_start, Math.Abs(p_end - p_start + 1)), killPlural)
                            Catch
                            End Try
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            tmpStr = defText & "-MsgID: " & CStr(resTextID)
        End Try

        Return tmpStr
    End Function

#End Region

#Region "Check - Routinen für den Formularaufbau"

    '#################################################################################
    '# Grafische Schnittstellen 
    '#################################################################################


    ''' <summary>function key button style of the project (fktButtonStyle)</summary>
    Public Enum plcButtonStyle
        ''' <summary>
        ''' Only the value 3 is named; the VisuInBeckhoffstyle overloads compare fktButtonStyle with
        ''' it to choose the menu icon rules.
        ''' </summary>
        PLCB_Beckhoff = 3
    End Enum

    ''' <summary>
    ''' Prüft ob grafische Schnittstellen in Style Beckhoff laufen und setzt ggf. Parameter dazu
    ''' </summary>
    ''' <returns>True ist Style Beckhoff</returns>
    Public Function VisuInBeckhoffstyle(Optional ByRef iconSize As Integer = -1) As Boolean
        ' iconSize works as an in/out flag: the default -1 asks only for the style. Any value 0 or
        ' above asks for the menu icon size, which becomes the MenuImageMinSize setting (48 when
        ' that is 0) in the matching style and 32 otherwise. This overload reads through a new
        ' clsAppData and reads the setting only in the matching style, so an unreadable setting
        ' cannot keep iconSize from becoming 32.
        Dim blnStyleB As Boolean = False
        Try

            Dim cBase As New clsAppData

            blnStyleB = (cBase.fktButtonStyle = plcButtonStyle.PLCB_Beckhoff)

            If iconSize >= 0 Then
                If blnStyleB Then
                    iconSize = CInt(cBase.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_MNUIMAGEMINSIZE))
                    If iconSize = 0 Then iconSize = 48
                Else
                    iconSize = 32
                End If
            End If

        Catch
        End Try
        Return blnStyleB
    End Function

    ''' <summary>
    ''' Prüft ob grafische Schnittstellen in Style Beckhoff laufen und setzt ggf. Parameter dazu
    ''' </summary>
    ''' <param name="cBuild">clsConnBuilder-Class</param>
    ''' <returns>True ist Style Beckhoff</returns>
    Public Function VisuInBeckhoffstyle(ByVal cBuild As ProjNetMain.clsConnBuilder, Optional ByRef iconSize As Integer = -1) As Boolean
        ' Same rules through a clsConnBuilder, but here the setting is read before the style test;
        ' if CInt throws, iconSize keeps the caller's value even in the other style and the result
        ' is False.
        Dim blnStyleB As Boolean = False
        Try
            blnStyleB = (cBuild.fktButtonStyle = plcButtonStyle.PLCB_Beckhoff)
            If iconSize >= 0 Then
                iconSize = CInt(cBuild.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_MNUIMAGEMINSIZE))
                If blnStyleB Then
                    If iconSize = 0 Then iconSize = 48
                Else
                    iconSize = 32
                End If

            End If

        Catch
        End Try
        Return blnStyleB
    End Function

    ''' <summary>
    ''' Prüft ob grafische Schnittstellen in Style Beckhoff laufen
    ''' </summary>
    ''' <param name="cAppData">clsAppData-Class</param>
    ''' <returns>True ist Style Beckhoff</returns>
    Public Function VisuInBeckhoffstyle(ByVal cAppData As ProjNetMain.clsAppData, Optional ByRef iconSize As Integer = -1) As Boolean
        ' Same rules as the clsConnBuilder overload, reading through the clsAppData passed in,
        ' including the setting being read before the style test.
        Dim blnStyleB As Boolean = False
        Try
            blnStyleB = (cAppData.fktButtonStyle = plcButtonStyle.PLCB_Beckhoff)
            If iconSize >= 0 Then
                iconSize = CInt(cAppData.getSettings(SNAME_PROJECTSETTINGS).Item(PRJRES_MNUIMAGEMINSIZE))
                If blnStyleB Then
                    If iconSize = 0 Then iconSize = 48
                Else
                    iconSize = 32
                End If

            End If

        Catch
        End Try
        Return blnStyleB
    End Function

    '#################################################################################
    '# Prüfroutinen für eingelesenen Resourcen
    '#################################################################################


    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen True oder False-Wert darstellt
    ''' </summary>
    ''' <param name="resValue">Value string</param>
    ''' <param name="defValue">Boolean-default value</param>
    ''' <returns>True(1) or False(0)</returns>
    Public Function GetCheckedSettingParameter(ByVal resValue As String, ByVal defValue As Boolean) As Boolean
        ' Apart from a leading "OF", which gives False, only the first character after trimming
        ' and upper-casing decides. It is looked up in
        ' TRUE_CHARS first, then in FALSE_CHARS. Anything else, an empty string or Nothing gives
        ' defValue. Examples: "yes", "true" and "1" give True; "no", "false" and "0" give False.
        Dim blnFlag As Boolean = defValue
        Try
            Dim tmp_val As String = resValue.Trim.ToUpper
            If tmp_val.Length = 0 Then
                blnFlag = defValue
                Exit Try
            End If
            ' "OF" is tested before the character tables because its first letter O is in
            ' TRUE_CHARS; without this check "OFF" would read as True, while "ON" still reads as
            ' True.
            If tmp_val.StartsWith("OF", StringComparison.Ordinal) Then blnFlag = False : Exit Try
            If InStr(TRUE_CHARS, tmp_val.Substring(0, 1)) <> 0 Then blnFlag = True : Exit Try
            If InStr(FALSE_CHARS, tmp_val.Substring(0, 1)) <> 0 Then blnFlag = False : Exit Try
            blnFlag = defValue
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen defaultValue darstellt
    ''' </summary>
    ''' <param name="paramValue">Value string</param>
    ''' <param name="defValue">String-default value</param>
    ''' <returns></returns>
    Public Function GetCheckedSettingParameter(ByVal paramValue As String, ByVal defValue As String) As String
        ' Returns paramValue trimmed, or defValue when it is Nothing, empty or only spaces. The
        ' upper-cased copy serves only the length test, so the result keeps the original casing.
        Dim strFlag As String = defValue
        Try
            If paramValue Is Nothing Then
                Exit Try
            End If
            Dim tmp_val As String = paramValue.Trim.ToUpper
            If tmp_val.Length = 0 Then
                strFlag = defValue
                Exit Try
            End If
            strFlag = paramValue.Trim
        Catch

        End Try
        Return strFlag
    End Function

    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen Integer darstellt
    ''' </summary>
    ''' <param name="resValue">Value string</param>
    ''' <param name="defValue">Integer default value</param>
    ''' <param name="rangeStr">Range string e.g. -> "0#99</param>
    ''' <returns>Integer value</returns>
    Public Function GetCheckedSettingParameter(ByVal resValue As String, _
                                               ByVal defValue As Integer, _
                                               Optional ByVal rangeStr As String = "") As Integer
        ' Converts resValue with CInt when IsNumeric accepts it; rangeStr "min#max" then limits
        ' the result. Out-of-range, non-numeric, Nothing or overflowing input gives defValue.
        ' Examples: "150" with "0#99" gives defValue; "42" with "99#0" gives 42; "7.6" gives 8
        ' because CInt rounds.
        Dim iFlag As Integer = defValue
        Try
            If IsNumeric(resValue) Then
                Dim tmpVal As Integer = CInt(resValue)
                If rangeStr.Length > 0 Then
                    Dim arrRange As String() = rangeStr.Split("#"c)
                    ' A range string without "#" yields one part, so the value is taken without
                    ' limits.
                    If arrRange.Count >= 2 Then
                        Dim iMin As Integer = arrRange(0)
                        Dim iMax As Integer = arrRange(1)
                        ' Bounds written as "99#0" are swapped, so their order in the range string
                        ' does not matter; bounds that are not numbers throw and leave defValue.
                        If iMin > iMax Then
                            iMin = arrRange(1)
                            iMax = arrRange(0)
                        End If
                        If tmpVal >= iMin AndAlso tmpVal <= iMax Then iFlag = tmpVal
                    Else
                        iFlag = tmpVal
                    End If
                Else
                    iFlag = tmpVal
                End If
            End If
        Catch
        End Try
        Return iFlag
    End Function

    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen single - Wert darstellt
    ''' </summary>
    ''' <param name="resValue">Value string</param>
    ''' <param name="defValue">Single default value</param>
    ''' <param name="rangeStr">Range string e.g. -> "0#99</param>
    ''' <returns>Single value</returns>
    Public Function GetCheckedSettingParameter(ByVal resValue As String, _
                                               ByVal defValue As Single, _
                                               Optional ByVal rangeStr As String = "") As Single
        ' Same rules as the Integer overload, but compared as Double and narrowed to Single only
        ' when stored, so "7.6" stays 7.6 and "150" with "0#99" still gives defValue.
        Dim iFlag As Single = defValue
        Try
            If IsNumeric(resValue) Then
                Dim tmpVal As Double = CDbl(resValue)
                If rangeStr.Length > 0 Then
                    Dim arrRange As String() = rangeStr.Split("#"c)
                    If arrRange.Count >= 2 Then
                        Dim iMin As Single = CDbl(arrRange(0))
                        Dim iMax As Single = CDbl(arrRange(1))
                        If iMin > iMax Then
                            iMin = CSng(arrRange(1))
                            iMax = CSng(arrRange(0))
                        End If
                        If tmpVal >= iMin AndAlso tmpVal <= iMax Then iFlag = CSng(tmpVal)
                    Else
                        iFlag = CSng(tmpVal)
                    End If
                Else
                    iFlag = CSng(tmpVal)
                End If
            End If
        Catch
        End Try
        Return iFlag
    End Function

    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen Double - Wert darstellt
    ''' </summary>
    ''' <param name="resValue">Value string</param>
    ''' <param name="defValue">Double default value</param>
    ''' <param name="rangeStr">Range string e.g. -> "0#99</param>
    ''' <returns>Double value</returns>
    Public Function GetCheckedSettingParameter(ByVal resValue As String, _
                                               ByVal defValue As Double, _
                                               Optional ByVal rangeStr As String = "") As Double
        ' Same rules as the Integer overload in full Double precision; non-numeric bounds throw
        ' and leave defValue.
        Dim dFlag As Double = defValue
        Try
            If IsNumeric(resValue) Then
                Dim tmpVal As Double = CDbl(resValue)
                If rangeStr.Length > 0 Then
                    Dim arrRange As String() = rangeStr.Split("#"c)
                    If arrRange.Count >= 2 Then
                        Dim dMin As Double = CDbl(arrRange(0))
                        Dim dMax As Double = CDbl(arrRange(1))
                        If dMin > dMax Then
                            dMin = CDbl(arrRange(1))
                            dMax = CDbl(arrRange(0))
                        End If
                        If tmpVal >= dMin AndAlso tmpVal <= dMax Then dFlag = tmpVal
                    Else
                        dFlag = tmpVal
                    End If
                Else
                    dFlag = tmpVal
                End If
            End If
        Catch
        End Try
        Return dFlag
    End Function

    ''' <summary>
    ''' Prüfroutine ob Wert geändert werden darf?
    ''' </summary>
    ''' <param name="paramValue">Wert als String</param>
    ''' <param name="defValue">Default Bool</param>
    ''' <param name="targetVar">Variable, gleich reference der Variablen</param>
    ''' <returns>True => wenn erfolgreich geändert werden konnte, sonstige Exceptions</returns>
    Public Function GetChangedSettingParameter(ByVal paramValue As String, _
                                               ByVal defValue As Boolean, _
                                               ByRef targetVar As Boolean) As Boolean

        ' Parses paramValue with the matching GetCheckedSettingParameter and writes the result
        ' into targetVar only when it differs, returning True exactly then. Because a missing or
        ' unknown value turns into defValue, a blank setting can still change targetVar to the
        ' default and report True.
        Dim blnNewValue As Boolean = False
        Dim blnFlag As Boolean = False
        Try
            blnNewValue = GetCheckedSettingParameter(paramValue, defValue)
            If targetVar <> blnNewValue Then
                targetVar = blnNewValue
                blnFlag = True
            End If
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Prüfroutine ob Wert geändert werden darf?
    ''' </summary>
    ''' <param name="paramValue">Wert als String</param>
    ''' <param name="defValue">Default String</param>
    ''' <param name="targetVar">Variable, gleich reference der Variablen</param>
    ''' <returns>True => wenn erfolgreich geändert werden konnte, sonstige Exceptions</returns>
    ''' <remarks>
    ''' Gibt zurück ob der Parameterwert übernommen werden konnte - Hinweis:
    ''' das der Parameterwert gleich dem vorhandenen Werten hat, wird auch als "True" zurückgegeben
    ''' </remarks>
    Public Function GetChangedSettingParameter(ByVal paramValue As String, _
                                               ByVal defValue As String, _
                                               ByRef targetVar As String) As Boolean

        ' Compares case-sensitively with the trimmed new value; only a differing value is written
        ' and reported as True, so " abc " replacing "abc" counts as no change.
        Dim blnFlag As Boolean = False
        Try
            Dim newValue As String = GetCheckedSettingParameter(paramValue, defValue)
            If targetVar <> newValue Then
                targetVar = newValue
                blnFlag = True
            End If
        Catch

        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Prüfroutine ob Wert geändert werden darf?
    ''' </summary>
    ''' <param name="paramValue">Wert als String</param>
    ''' <param name="defValue">Default Integer</param>
    ''' <param name="targetVar">Variable, gleich reference der Variablen</param>
    ''' <returns>True => wenn erfolgreich geändert werden konnte, sonstige Exceptions</returns>
    Public Function GetChangedSettingParameter(ByVal paramValue As String, _
                                               ByVal defValue As Integer, _
                                               ByRef targetVar As Integer, _
                                               Optional ByVal rangeStr As String = "") As Boolean

        ' rangeStr goes to the Integer parser, so a value outside the range resets targetVar to
        ' defValue and is reported as a change when the two differ.
        Dim blnFlag As Boolean = False
        Try
            Dim tmpValue As Integer = GetCheckedSettingParameter(paramValue, defValue, rangeStr)
            If targetVar <> tmpValue Then
                targetVar = tmpValue
                blnFlag = True
            End If
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Prüfroutine ob Wert geändert werden darf?
    ''' </summary>
    ''' <param name="paramValue">Wert als String</param>
    ''' <param name="defValue">Default Double</param>
    ''' <param name="targetVar">Variable, gleich reference der Variablen</param>
    ''' <returns>True => wenn erfolgreich geändert werden konnte, sonstige Exceptions</returns>
    Public Function GetChangedSettingParameter(ByVal paramValue As String, _
                                               ByVal defValue As Double, _
                                               ByRef targetVar As Double, _
                                               Optional ByVal rangeStr As String = "") As Boolean

        Dim blnFlag As Boolean = False
        Try
            Dim newValue As Double = GetCheckedSettingParameter(paramValue, defValue, rangeStr)
            If targetVar <> newValue Then
                targetVar = newValue
                blnFlag = True
            End If
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Parses as Single with a Single default but stores into a Double; the comparison widens the
    ''' Single, so a stored Double such as 0.1 first counts as changed and is replaced by the
    ''' Single's widened value, after which repeated calls report no change.
    ''' </summary>
    Public Function GetChangedSettingParameter(ByVal paramValue As String, _
                                               ByVal defValue As Single, _
                                               ByRef targetVar As Double, _
                                               Optional ByVal rangeStr As String = "") As Boolean

        Dim blnFlag As Boolean = False
        Try
            Dim newValue As Single = GetCheckedSettingParameter(paramValue, defValue, rangeStr)
            If targetVar <> newValue Then
                targetVar = CDbl(newValue)
                blnFlag = True
            End If
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen Objekt-Wert darstellt
    ''' </summary>
    ''' <param name="resValue">Value string</param>
    ''' <param name="defValue">Object default value</param>
    ''' <returns>Object value</returns>
    Public Function GetSettingParameter(ByVal resValue As String, ByVal defValue As Object) As Object
        ' Because defValue is typed Object, the call below is bound at run time, so the Integer,
        ' Single, Double, String or Boolean parser runs according to the type the caller passed;
        ' the result comes back boxed in Object.
        Dim objFlag As Object = defValue
        Try
            objFlag = GetCheckedSettingParameter(resValue, defValue)
        Catch ex As Exception
        End Try

        Return objFlag
    End Function

    ''' <summary>
    ''' prüft ob der eingelesene Ressourcen-String einen Objekt-Wert darstellt
    ''' </summary>
    ''' <param name="resValue">Value string</param>
    ''' <param name="defValue">Object default value</param>
    ''' <returns>Object value</returns>
    Public Function GetSettingParameter(ByVal resValue As String, ByVal defValue As Object, _
                                        ByVal nullNotAllow As Boolean) As Object
        ' After parsing, a String result that is empty, or any other result equal to 0, is
        ' replaced by defValue. That lets a stored 0 mean "use the default"; HasChanged relies on
        ' it so a color stored as 0 falls back to the named default color.
        Dim objFlag As Object = defValue
        Try
            objFlag = GetCheckedSettingParameter(resValue, defValue)
            ' A Nothing defValue makes GetType throw after parsing, so the parsed value is
            ' returned without the zero check.
            Dim tmpType As System.Type = defValue.GetType()
            Dim tmpTypeName As String = tmpType.Name

            Select Case tmpTypeName
                Case "String"
                    ' For strings "= Nothing" is also True for an empty string in VB, so both
                    ' cases restore the default.
                    If objFlag = Nothing OrElse objFlag = "" Then
                        objFlag = defValue
                    End If

                Case Else
                    ' Boolean results are compared with 0 as well, so a parsed False is also
                    ' replaced by defValue.
                    If objFlag = 0 Then
                        objFlag = defValue
                    End If
            End Select

        Catch ex As Exception
        End Try

        Return objFlag
    End Function

#End Region

#Region "Schema - und Layout- Methoden "

    ''' <summary>
    ''' Hier werden alle Settings auf das Ressourcen-Colorschema diese Vorlage geändert
    ''' </summary>
    ''' <param name="cAppData">AppDate</param>
    ''' <param name="applPath">Applicationspath</param>
    ''' <param name="schemaName">Name der Ressource in Vorlage</param>
    ''' <param name="resFilename">Ressourcen suchname (z.B. 'Main*')</param>
    ''' <returns>True/False</returns>
    Public Function WriteSchemaToGlobalSettings(ByVal cAppData As clsAppData, _
                                                ByVal applPath As String, _
                                                ByVal schemaName As String, _
                                                Optional ByVal resFilename As String = "*") As Boolean
        ' schemaName is split on SPLIT_CHARS into a schema name, an alternating-color mode and a
        ' reset mode, e.g. "Default;2;1"; a missing part counts as "0". For that example the
        ' built-in colors are restored first, the settings files and every AlternatingRows
        ' attribute are rewritten, and the grid color attributes are blanked without
        ' AlternatingRows. A clsColorSchema for the name supplies all colors.
        Dim blnFlag As Boolean = False
        Try

            Dim arrSchema As String() = schemaName.Split(SPLIT_CHARS)
            Dim curCSData As New clsColorSchema(applPath, "", arrSchema(0))

            ' The defaults must be restored before changeSettingsToColorSchema runs, because it
            ' passes the BaseGridDisplFormat colors as fallbacks when writing the settings files.
            If arrSchema.Length > 1 AndAlso arrSchema(1) = "2" AndAlso arrSchema(0).ToLower = "default" Then
                ' Für die Standard Vorlage müssen auch die Grafischen Schnittstellen geändert werden
                ' hier manuell auf die default values zurück setzen
                ' Für ein bereits laufendes Programm müssen dann die Module informiert werden (optimierung)
                BaseGridDisplFormat.GetDefaultColors()
            End If

            ' The same mode also drives the settings rewrite, so the schema name reaches
            ' RES_DISPLCOLORSCHEMA only when this part is not "0".
            If arrSchema.Length > 1 AndAlso arrSchema(1) <> "0" Then
                ' alternating Rowcolor
                changeSettingsToColorSchema(cAppData, applPath, arrSchema(0), resFilename, curCSData)

                ' alle xgrd Resources nachfolgen
                changeXGRD_ColorAlternating(applPath, curCSData, resFilename)
            End If

            ' Reset mode "2" also blanks AlternatingRows; any other value except "0" blanks only
            ' the caption, split, heading and back colors.
            If arrSchema.Length > 2 AndAlso arrSchema(2) <> "0" Then
                ' alle xgrd Resources nachfolgen
                resetXGRD_ColorAttribute(applPath, (arrSchema(2) = "2"), resFilename, cAppData)
            End If

            curCSData = Nothing

        Catch ex As Exception
        End Try
        Return blnFlag
    End Function
    ''' <summary>
    ''' Hier wird der String von Comboselected als Benutzerlevel 
    ''' </summary>
    ''' <param name="userRights">z.B: 2</param>
    ''' <param name="resPath">resPath z.B.: '\sub\data'</param>
    ''' <param name="resFilename">Ressourcen suchname (z.B. 'Main*')</param>
    ''' <returns>True/False</returns>
    Public Function WriteVisibleUserRightsToGridResourcen(ByVal cAppData As clsAppData, _
                                                ByVal applPath As String, _
                                                ByVal userRights As String, _
                                                Optional ByVal resPath As String = "", _
                                                Optional ByVal resFilename As String = "*") As Boolean
        ' userRights is read like a combo entry whose second SPLIT_CHARS part is the level, e.g.
        ' "Operator;2" gives level 2. A missing or "0" level changes nothing, and a level that is
        ' not a number makes CInt throw so nothing is written.
        Dim blnFlag As Boolean = False
        Try

            Dim arrLevel As String() = userRights.Split(SPLIT_CHARS)


            If arrLevel.Length > 1 AndAlso arrLevel(1) <> "0" Then
                ' Änderungen in ALLEN Ressourcen speichern 
                changeXGRD_VisibleUserRights(applPath, CInt(arrLevel(1)), resPath, resFilename)
            End If

        Catch ex As Exception

        End Try

        Return blnFlag
    End Function


    ''' <summary>
    ''' Lädt eine XML-Datei und liefert die Knoten zum XPath-Ausdruck
    ''' </summary>
    ''' <param name="fullPath">Pfad der XML-Datei</param>
    ''' <param name="xPath">XpathStatement</param>
    ''' <returns>Knotenliste oder Nothing</returns>
    Private Function selectXMLNodes(ByVal fullPath As String, _
                                    ByVal xPath As String) As XmlNodeList

        ' Returns Nothing on any load or XPath failure, which both callers test before use.
        Try
            Dim xmldoc As New XmlDocument()
            ' With no resolver the document does not fetch external resources such as a referenced
            ' DTD while loading.
            xmldoc.XmlResolver = Nothing
            xmldoc.Load(fullPath)
            Return xmldoc.SelectNodes(xPath)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For each file under applPath\LangRes\Grid, subfolders included, matching resfileName &amp;
    ''' ".xgrd", it walks the attributes of /GridResource/Grid. An AlternatingRows value that is not
    ''' empty is overwritten with the schema's alternate row color as a signed ARGB integer; an
    ''' empty or missing attribute stays as it is. One XmlDocument is reused, each Load replacing
    ''' the previous content, and only changed files are saved.
    ''' </summary>
    Private Function changeXGRD_ColorAlternating(ByVal applPath As String, _
                                                ByVal colorSchemaData As clsColorSchema, _
                                                ByVal resfileName As String) As Boolean
        Dim blnFlag As Boolean = False
        Dim myXMLDoc As XmlDocument
        Dim nav As System.Xml.XPath.XPathNavigator
        Dim navNode As System.Xml.XPath.XPathNavigator
        Dim blnChanged As Boolean
        Try

            myXMLDoc = New XmlDocument
            myXMLDoc.XmlResolver = Nothing

            Dim dirInfo As New DirectoryInfo(applPath & "\LangRes\Grid")
            ' resfileName is a wildcard pattern, e.g. "Main*" matches every Main*.xgrd at any
            ' depth; "*" matches all grid resources.
            Dim fileInfos() As FileInfo = dirInfo.GetFiles(resfileName & ".xgrd", SearchOption.AllDirectories)

            ' alle XGRD - Ressourcen durchlaufen
            For Each fileInfo As FileInfo In fileInfos
                ' XMLDoc
                myXMLDoc.Load(fileInfo.FullName)
                nav = myXMLDoc.CreateNavigator()

                ' Only the attributes of the first Grid element below the GridResource root are
                ' examined; a file without one is skipped unsaved.
                navNode = nav.SelectSingleNode("/GridResource/Grid")

                If Not (navNode Is Nothing) Then
                    ' Nodes prüfen
                    If navNode.HasAttributes Then
                        navNode.MoveToFirstAttribute()
                        blnChanged = False

                        ' der alternative Rowcolor
                        Do

                            ' The loop ends at the first attribute it changes or after the last
                            ' attribute of the element.
                            Select Case navNode.Name
                                Case "AlternatingRows"
                                    If navNode.Value.Length > 0 Then
                                        ' getColorFromSchema maps the attribute name to a schema
                                        ' color; for AlternatingRows that is the alternate row
                                        ' color.
                                        navNode.SetValue(CStr(getColorFromSchema(navNode.Name, colorSchemaData)))
                                        blnChanged = True
                                    End If
                            End Select

                        Loop While Not (blnChanged) AndAlso navNode.MoveToNextAttribute
                    End If

                    ' Unchanged files are not rewritten, so their timestamps stay as they were.
                    If blnChanged Then myXMLDoc.Save(fileInfo.FullName)

                End If
            Next

            blnFlag = True
        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Sets the grid color attributes of each matching .xgrd file to empty text and adds any of
    ''' them that are missing as empty attributes. colName starts as the list of wanted names and
    ''' loses each name found, so whatever remains afterwards is exactly what must be created. An
    ''' existing AlternatingRows attribute is blanked either way; resetAlternate only decides
    ''' whether a missing one is added. Every file with a Grid element is saved, changed or not.
    ''' </summary>
    Private Function resetXGRD_ColorAttribute(ByVal applPath As String, ByVal resetAlternate As Boolean, ByVal resfileName As String, ByVal cAppData As ProjNetMain.clsAppData) As Boolean
        Dim blnFlag As Boolean = False
        Try

            Dim myXMLDoc As New XmlDocument
            Dim nav As System.Xml.XPath.XPathNavigator
            Dim navNode As System.Xml.XPath.XPathNavigator
            Dim colName As New Collection

            myXMLDoc.XmlResolver = Nothing

            Dim dirInfo As New DirectoryInfo(applPath & "\LangRes\Grid")
            Dim fileInfos() As FileInfo = dirInfo.GetFiles(resfileName & ".xgrd", SearchOption.AllDirectories)

            ' alle XGRD - Ressourcen durchlaufen
            For Each fileInfo As FileInfo In fileInfos
                ' XMLDoc
                myXMLDoc.Load(fileInfo.FullName)
                nav = myXMLDoc.CreateNavigator()

                ' The wanted-name list is rebuilt for every file because the previous file removed
                ' its found entries from it.
                colName.Clear()
                colName.Add("CaptionBackColor", "CaptionBackColor")
                colName.Add("CaptionBackColor2", "CaptionBackColor2")
                colName.Add("SplitBackColor", "SplitBackColor")
                colName.Add("SplitBackColor2", "SplitBackColor2")
                colName.Add("HeadBackColor", "HeadBackColor")
                colName.Add("HeadBackColor2", "HeadBackColor2")
                colName.Add("BackColor", "BackColor")

                If resetAlternate Then
                    colName.Add("AlternatingRows", "AlternatingRows")
                End If

                navNode = nav.SelectSingleNode("/GridResource/Grid")

                If Not (navNode Is Nothing) Then
                    ' Nodes prüfen
                    If navNode.HasAttributes Then
                        navNode.MoveToFirstAttribute()

                        Do
                            Select Case navNode.Name
                                Case "CaptionBackColor", _
                                     "CaptionBackColor2", _
                                     "SplitBackColor", _
                                     "SplitBackColor2", _
                                     "HeadBackColor", _
                                     "HeadBackColor2", _
                                     "BackColor", _
                                     "AlternatingRows"
                                    navNode.SetValue("")

                                    Try
                                        ' Removing a name that is not in the collection, such as
                                        ' AlternatingRows when it was not added, throws and is
                                        ' ignored.
                                        colName.Remove(navNode.Name)
                                    Catch
                                    End Try

                            End Select
                        Loop While navNode.MoveToNextAttribute
                        If colName.Count > 0 Then
                            ' After the attribute loop the navigator sits on the last attribute;
                            ' MoveToParent returns it to the Grid element so CreateAttribute adds
                            ' the attributes there.
                            navNode.MoveToParent()
                            For Each fN As String In colName
                                Select Case fN
                                    Case "CaptionBackColor", _
                                         "CaptionBackColor2", _
                                         "SplitBackColor", _
                                         "SplitBackColor2", _
                                         "HeadBackColor", _
                                         "HeadBackColor2", _
                                         "BackColor", _
                                         "AlternatingRows"

                                        navNode.CreateAttribute(Nothing, fN, Nothing, "")
                                End Select
                            Next
                        End If

                    End If
                    Try
                        ' A file that cannot be written is skipped so that the remaining files are
                        ' still processed.
                        myXMLDoc.Save(fileInfo.FullName)
                    Catch
                    End Try
                End If
            Next

            blnFlag = True
        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Eintragen der Userrights (als && - Statement Bit-weise) in XGRD-visibleUserRights Settings
    ''' </summary>
    ''' <param name="applPath">appl_path</param>
    ''' <returns>true = gespeichert, false = Errors</returns>
    Private Function changeXGRD_VisibleUserRights(ByVal applPath As String, ByVal userRights As Integer, ByVal resPath As String, ByVal resFileName As String) As Boolean
        ' Walks the direct children of /GridResource in each matching .xgrd below
        ' applPath\LangRes\Grid plus resPath. For a Columns element whose first attribute is
        ' datafield and whose field name contains none of "bezeichnung", "ident", "index" or
        ' "visible", VisibleUserRights is set to userRights if it exists with a value, left alone
        ' if it exists empty, and created if absent. A file is saved only when something was set
        ' or created.
        Dim blnFlag As Boolean = False

        Try
            Dim myXMLDoc As New XmlDocument

            Dim nav As System.Xml.XPath.XPathNavigator
            Dim navNode As System.Xml.XPath.XPathNavigator
            Dim colName As String
            Dim attChange As Boolean
            Dim resChange As Boolean

            myXMLDoc.XmlResolver = Nothing

            Dim dirInfo As New DirectoryInfo(applPath & "\LangRes\Grid" & resPath)
            ' resPath is appended directly to the folder path, so it must start with a backslash,
            ' e.g. "\sub\data"; an empty resPath searches the whole LangRes\Grid tree.
            Dim fileInfos() As FileInfo = dirInfo.GetFiles(resFileName & ".xgrd", SearchOption.AllDirectories)

            ' alle XGRD - Ressourcen durchlaufen
            For Each fileInfo As FileInfo In fileInfos
                ' XMLDoc
                myXMLDoc.Load(fileInfo.FullName)
                nav = myXMLDoc.CreateNavigator()
                attChange = False
                resChange = False

                navNode = nav.SelectSingleNode("/GridResource")

                If Not (navNode Is Nothing) Then
                    ' Nodes prüfen
                    If navNode.HasChildren Then
                        navNode.MoveToFirstChild()

                        Do
                            ' Non-element children such as comments or text are passed over.
                            If navNode.NodeType = XPath.XPathNodeType.Element Then
                                If navNode.Name = "Columns" Then
                                    If navNode.HasAttributes Then
                                        ' all attributes of column
                                        navNode.MoveToFirstAttribute()
                                        ' colName first holds the first attribute's name and then
                                        ' the field value; only a datafield attribute in first
                                        ' position qualifies a column, in any letter case.
                                        colName = navNode.Name.ToLower

                                        If colName = "datafield" Then
                                            colName = navNode.Value.ToLower
                                            ' Columns whose field contains one of these four words
                                            ' keep their rights, e.g. a field named "ArtIdent" is
                                            ' never changed.
                                            If Not (colName.Contains("bezeichnung") OrElse colName.Contains("ident") OrElse colName.Contains("index") OrElse colName.Contains("visible")) Then
                                                attChange = False

                                                Do While navNode.MoveToNextAttribute And Not (attChange)

                                                    Select Case navNode.Name
                                                        Case "VisibleUserRights"
                                                            If navNode.Value.Length > 0 Then
                                                                navNode.SetValue(CStr(userRights))
                                                                attChange = True
                                                                resChange = True
                                                            Else
                                                                attChange = True
                                                            End If
                                                    End Select

                                                Loop

                                                ' Each branch returns the navigator from an
                                                ' attribute to the Columns element, so MoveToNext
                                                ' continues with the next sibling instead of
                                                ' stopping.
                                                navNode.MoveToParent()

                                                ' userrights - attribute vorhanden ?
                                                If Not (attChange) Then
                                                    ' No VisibleUserRights attribute was found on this
                                                    ' column, so one is created with the new level.
                                                    navNode.CreateAttribute(Nothing, "VisibleUserRights", Nothing, CStr(userRights))
                                                    attChange = True
                                                    resChange = True
                                                End If
                                            Else
                                                navNode.MoveToParent()
                                            End If
                                        Else
                                            navNode.MoveToParent()
                                        End If
                                    End If
                                End If
                            End If
                        Loop While navNode.MoveToNext

                        If resChange Then myXMLDoc.Save(fileInfo.FullName)

                    End If

                End If
            Next

            blnFlag = True
        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Maps a grid attribute name to a schema color and returns it as a signed ARGB integer; split
    ''' colors share the caption entries. An unknown name leaves tmpCol as the empty Color, whose
    ''' ARGB value is 0, and a failing schema lookup returns yellow's value.
    ''' </summary>
    Private Function getColorFromSchema(ByVal colorName As String, ByVal colorSchemaData As clsColorSchema) As Integer
        Dim tmpCol As Color

        Try
            Select Case colorName
                Case "CaptionBackColor"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR)
                Case "CaptionBackColor2"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2)
                Case "SplitBackColor"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR)
                Case "SplitBackColor2"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2)
                Case "HeadBackColor"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR)
                Case "HeadBackColor2"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR2)
                Case "BackColor"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEBACKCOLOR)
                Case "AlternatingRows"
                    tmpCol = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR)

            End Select

            getColorFromSchema = tmpCol.ToArgb

        Catch ex As Exception
            tmpCol = Color.Yellow
            getColorFromSchema = tmpCol.ToArgb
        End Try

    End Function

    ''' <summary>
    ''' Finds settings files named settingsName &amp; ".xse" below applPath\System and handles each
    ''' through the section named by the file name before its first dot. The ProjectSettings section
    ''' gets fixed font limits, all fifteen grid color keys, function and error colors and the
    ''' gradient mode from the schema, with BaseGridDisplFormat colors as fallbacks. Any other
    ''' section only gets RES_DISPLCOLORSCHEMA set to the schema name and a nonempty
    ''' RES_GRIDALTROWCOLOR replaced, each only where the key exists. A changed section is saved and
    ''' then reloaded in cAppData.
    ''' </summary>
    Private Function changeSettingsToColorSchema(ByVal cAppData As clsAppData, ByVal applPath As String, ByVal colorSchemaName As String, ByVal settingsName As String, ByVal colorSchemaData As clsColorSchema) As Boolean
        Dim blnFlag As Boolean = False

        Try
            Dim arrSetting As String()
            Dim blnChanged As Boolean = False
            Dim curSetten As clsMySettings = Nothing
            Dim myColor As Color

            Dim dirInfo As New DirectoryInfo(applPath & "\System")
            Dim fileInfos() As FileInfo = dirInfo.GetFiles(settingsName & ".xse", SearchOption.AllDirectories)

            For Each fileInfo As FileInfo In fileInfos
                ' Split with a String argument uses its first character, so "ProjectSettings.xse"
                ' gives the section name ProjectSettings.
                arrSetting = fileInfo.Name.Split(".")
                Try

                    ' A section that cAppData cannot supply comes back as Nothing or throws;
                    ' either way the file is skipped without saving.
                    curSetten = cAppData.getSettings(arrSetting(0).ToString)

                    If Not (curSetten Is Nothing) Then

                        ' Upper-casing makes the section test case-insensitive, so
                        ' "projectsettings.xse" takes this branch as well.
                        If arrSetting(0).ToUpper = "PROJECTSETTINGS" Then
                            ' 8.9.09  Defaults - FontSize
                            Try
                                ' Applying a schema resets the grid maximum font to 16 and both
                                ' caption font keys to 10, whatever was stored before.
                                curSetten.Item(PRJRES_GRIDMAXFONTSIZE) = CStr(16)
                            Catch
                            End Try
                            Try
                                ' Both caption keys share one Try, so a failure on the first also
                                ' skips the second.
                                curSetten.Item("MaxGridCaptionFontSize") = CStr(10)
                                curSetten.Item("MaxGridCapFontSize") = CStr(10)
                            Catch
                            End Try
                            Try
                                ' The trailing argument is the fallback color handed to
                                ' getDataFromSchema; the value is stored as a signed ARGB integer
                                ' in text, the form HasChanged parses back.
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridCaptionColor)
                                curSetten.Item(PRJRES_DEFCOLORCAPTION) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridCaptionColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2CAPTION) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                ' Split captions take the same schema entries as the grid caption,
                                ' each with its own DisplFormat fallback.
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridSplitCaptionColor)
                                curSetten.Item(PRJRES_DEFCOLORSPLITCAPTION) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridSplitCaptionColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2SPLITCAPTION) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                                curSetten.Item(PRJRES_DEFCOLORCOLCAPTION) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridColumnCaptionColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2COLCAPTION) = CStr(myColor.ToArgb)
                            Catch
                            End Try

                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWHEIGHLIGHTCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridHighlightRowColor)
                                curSetten.Item(PRJRES_DEFCOLORHIGHLIGHTROW) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWHEIGHLIGHTCOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridHighlightRowColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2HIGHLIGHTROW) = CStr(myColor.ToArgb)
                            Catch
                            End Try

                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWSELECTCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridSelectedRowColor)
                                curSetten.Item(PRJRES_DEFCOLORSELROW) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWSELECTCOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridSelectedRowColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2SELROW) = CStr(myColor.ToArgb)
                            Catch
                            End Try

                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridSelectedCellColor)
                                curSetten.Item(PRJRES_DEFCOLORSELCELL) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridSelectedCellColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2SELCELL) = CStr(myColor.ToArgb)
                            Catch
                            End Try

                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FILTERLINECOLOR, Nothing, , BaseGridDisplFormat.DefaultGridFilterBarColor)
                                curSetten.Item(PRJRES_DEFCOLORFILTERBAR) = CStr(myColor.ToArgb)
                            Catch
                            End Try
                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FILTERLINECOLOR2, Nothing, , BaseGridDisplFormat.DefaultGridFilterBarColor2)
                                curSetten.Item(PRJRES_DEFCOLOR2FILTERBAR) = CStr(myColor.ToArgb)
                            Catch
                            End Try

                            Try
                                myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridAlternatingRowColor)
                                curSetten.Item(PRJRES_DEFCOLORALTERNATINGROWS) = CStr(myColor.ToArgb)
                            Catch
                            End Try

                            Try
                                ' Function Menu-/Button- Bereich
                                curSetten.Item(PRJRES_FUNCLBLCOLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FUNCTIONCOLOR).ToArgb)
                            Catch
                            End Try
                            Try
                                curSetten.Item(PRJRES_FUNCBTNCOLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.BUTTON1COLOR).ToArgb)
                            Catch
                            End Try

                            Try
                                curSetten.Item(PRJRES_ERRPRIOR0COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ERRORPRIOR0COLOR).ToArgb)
                            Catch
                            End Try
                            Try
                                curSetten.Item(PRJRES_ERRPRIOR1COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ERRORPRIOR1COLOR).ToArgb)
                            Catch
                            End Try
                            Try
                                curSetten.Item(PRJRES_ERRPRIOR2COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ERRORPRIOR2COLOR).ToArgb)
                            Catch
                            End Try
                            Try
                                curSetten.Item(PRJRES_ERRPRIOR3COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ERRORPRIOR3COLOR).ToArgb)
                            Catch
                            End Try

                            Try
                                curSetten.Item(PRJRES_PLCMANUAL1COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.PLCMANUAL1COLOR).ToArgb)
                            Catch
                            End Try
                            Try
                                ' A nonzero EDITABLECOLOR entry selects a separate second manual
                                ' color; zero makes the second key repeat the first manual color.
                                If colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.EDITABLECOLOR) <> 0 Then
                                    curSetten.Item(PRJRES_PLCMANUAL2COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.PLCMANUAL2COLOR).ToArgb)
                                Else
                                    curSetten.Item(PRJRES_PLCMANUAL2COLOR) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.PLCMANUAL1COLOR).ToArgb)
                                End If
                            Catch
                            End Try

                            Try
                                ' The gradient-mode key is written from the EDITABLECOLOR entry
                                ' converted with CStr, without ToArgb.
                                curSetten.Item(PRJRES_GRIDDEFGRADIENTMODE) = CStr(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.EDITABLECOLOR))
                            Catch
                            End Try

                            ' ProjectSettings is marked changed even when single keys failed, so
                            ' it is always saved and reloaded once reached.
                            blnChanged = True

                        Else
                            ' Andere Sections (Settings)
                            ' Überschreiben von Settings - any
                            Try
                                If curSetten.Exist(RES_DISPLCOLORSCHEMA) Then
                                    curSetten.Item(RES_DISPLCOLORSCHEMA) = colorSchemaName
                                    blnChanged = True
                                End If

                                If curSetten.Exist(RES_GRIDALTROWCOLOR) Then
                                    ' In VB a string compared with Nothing also matches the empty
                                    ' string, so an existing but empty alternating-row key is left
                                    ' as it is.
                                    If curSetten.Item(RES_GRIDALTROWCOLOR) <> Nothing Then
                                        myColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR, Nothing, , BaseGridDisplFormat.DefaultGridAlternatingRowColor)
                                        curSetten.Item(RES_GRIDALTROWCOLOR) = CStr(myColor.ToArgb)
                                        blnChanged = True
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                Catch
                End Try
                ' Save and reload run outside the inner Try, so a section is written even when one
                ' of its keys failed; resetting blnChanged keeps the next file from being saved by
                ' mistake.
                If blnChanged Then
                    curSetten.saveToDisk()
                    cAppData.reloadSettings(arrSetting(0))
                    blnChanged = False
                End If
            Next

            blnFlag = True
        Catch ex As Exception
        End Try

        Return blnFlag
    End Function

#End Region

#Region "Chemie - Datenbankabfragen"

    ''' <summary>
    ''' Loads the list file SYSTEM\UL below appPath, with no extension, and looks up userName
    ''' case-insensitively. On a match userRights and password are set and the result is True; a
    ''' missing or unreadable file returns False with both ByRef values untouched.
    ''' </summary>
    Public Function Read_UserFromList(ByVal appPath As String, ByVal userName As String, ByRef userRights As Integer, ByRef password As String) As Boolean
        Dim blnFlag As Boolean = False
        Try
            ' The XPath "/dataentry" selects the root element only when it is named dataentry, so
            ' a file with another root yields an empty list and False.
            Dim xlibItems As XmlNodeList = selectXMLNodes(appPath & "\SYSTEM\UL", "/dataentry")
            If Not IsNothing(xlibItems) Then
                blnFlag = readUserListEntrys(xlibItems, userName.ToLower, userRights, password)
            End If
        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Adds every USERNAME from the same list file to cUsername without clearing it first; the
    ''' result is True when the collection ends non-empty.
    ''' </summary>
    Public Function Get_UserList(ByVal appPath As String, ByRef cUsername As Collection) As Boolean
        Dim blnFlag As Boolean = False
        Try
            Dim xlibItems As XmlNodeList = selectXMLNodes(appPath & "\SYSTEM\UL", "/dataentry")
            If Not IsNothing(xlibItems) Then
                blnFlag = getUserListEntrys(xlibItems, cUsername)
            End If
        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Prüft die Berechtigung aus der XML-Benutzerliste
    ''' </summary>
    ''' <param name="userName">Benutzername</param>
    ''' <param name="password">Kennwort</param>
    ''' <returns>Rückgabe</returns>
    Private Function readUserListEntrys(ByVal xmlNodes As XmlNodeList, ByVal userName As String, ByRef userRights As Integer, ByRef password As String) As Boolean
        ' Reads each dataentry node with an XmlNodeReader, jumping from one UserList element to
        ' the next. Inside a UserList the child elements are read in order; USERNAME, PASSWORD and
        ' MEMBER are kept and any other element is skipped, until the reader reaches the closing
        ' UserList. The first entry whose name equals userName wins and ends every loop.
        Dim blnFlag As Boolean = False
        Try
            Dim xlibRead As XmlNodeReader = Nothing

            Dim nn As String
            Dim x As Integer
            Dim userListName As String
            Dim userListPW As String
            Dim userListRights As String
            Dim arr_pw() As String

            Try
                For i As Integer = 0 To xmlNodes.Count - 1

                    ' XMLDoc
                    xlibRead = New XmlNodeReader(xmlNodes(i))

                    With xlibRead
                        .Read()
                        If .NodeType = XmlNodeType.Element Then
                            nn = .Name.ToUpper

                            ' ReadToFollowing moves to the next UserList start tag anywhere after
                            ' the reader; the loop also stops once the user has been found.
                            Do While .ReadToFollowing("UserList") AndAlso Not (blnFlag)
                                If .NodeType = XmlNodeType.Element Then
                                    ' Read steps to the first node inside the UserList; if that is
                                    ' not an element, the entry is skipped.
                                    .Read()

                                    If .NodeType = XmlNodeType.Element Then
                                        userListName = "" : userListPW = "" : userListRights = ""

                                        Do
                                            Select Case .Name.ToUpper
                                                ' ReadElementString reads the text and moves past
                                                ' the end tag, so the loop needs no separate Read to
                                                ' reach the next child.
                                                Case "USERNAME" : userListName = .ReadElementString
                                                Case "PASSWORD" : userListPW = .ReadElementString
                                                Case "MEMBER" : userListRights = .ReadElementString
                                                Case Else : .ReadElementString()
                                            End Select
                                        Loop While Not (.Name = "UserList")
                                        ' Falls UserList Object auch "UserList"-Element enthält!!!

                                        Try
                                            ' userName arrives lower-cased from Read_UserFromList,
                                            ' so lower-casing the list name makes the match
                                            ' case-insensitive; an entry with an empty name never
                                            ' matches.
                                            If userListName.Length <> 0 AndAlso userListName.ToLower = userName Then
                                                ' ist Kennwort und Level vorhanden
                                                Try
                                                    ' A MEMBER value that is not a number, or a missing
                                                    ' one, gives the rights level 1.
                                                    userRights = CInt(userListRights)
                                                Catch ex As Exception
                                                    userRights = 1
                                                End Try
                                                password = ""
                                                ' PASSWORD holds "#"-separated character codes. The
                                                ' part before the first "#" is skipped, each later
                                                ' part becomes one character through Chr, and a part
                                                ' that is not a number is dropped; e.g. "x#65#66"
                                                ' gives "AB".
                                                arr_pw = userListPW.Split("#"c)
                                                For x = 1 To arr_pw.Length() - 1
                                                    Try
                                                        password += Chr(CInt(arr_pw(x)))
                                                    Catch
                                                    End Try
                                                Next
                                                blnFlag = True
                                            End If

                                        Catch
                                        End Try
                                    End If
                                Else
                                    .Read()
                                End If
                            Loop
                            ' A found user stops the scan of any further dataentry nodes.
                            If blnFlag Then Exit For
                        End If
                    End With
                Next
            Catch ex As Exception
                ' A read error is shown to the user in a message box, and the function returns
                ' what it found up to that point.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Finally
                If Not (IsNothing(xlibRead)) Then xlibRead.Close()
            End Try

        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Lesen der gespeicherten Username aus der XML-Benutzerliste
    ''' </summary>
    ''' <param name="cUsername">Sammlung der Usernamen</param>
    ''' <returns>Rückgabe</returns>
    Private Function getUserListEntrys(ByVal xmlNodes As XmlNodeList, ByRef cUsername As Collection) As Boolean
        ' Same walk as readUserListEntrys, but every USERNAME text is added to cUsername. blnFlag
        ' is set from the collection count after the first dataentry element, and once it is True
        ' the While condition ends any later UserList scan, so later dataentry nodes add nothing.
        Dim blnFlag As Boolean = False
        Try
            Dim xlibRead As XmlNodeReader = Nothing

            Dim nn As String
            Try
                For i As Integer = 0 To xmlNodes.Count - 1

                    ' XMLDoc
                    xlibRead = New XmlNodeReader(xmlNodes(i))

                    With xlibRead
                        .Read()
                        If .NodeType = XmlNodeType.Element Then
                            nn = .Name.ToUpper

                            Do While .ReadToFollowing("UserList") AndAlso Not (blnFlag)
                                If .NodeType = XmlNodeType.Element Then
                                    .Read()

                                    If .NodeType = XmlNodeType.Element Then
                                        Do
                                            Select Case .Name.ToUpper
                                                ' Names are added in file order with no key, so
                                                ' duplicates stay in the collection.
                                                Case "USERNAME" : cUsername.Add(.ReadElementString)
                                                Case Else : .ReadElementString()
                                            End Select
                                        Loop While Not (.Name = "UserList")
                                        ' Falls UserList Object auch "UserList"-Element enthält!!!
                                    End If
                                Else
                                    .Read()
                                End If
                            Loop
                            blnFlag = (cUsername.Count > 0)
                        End If
                    End With
                Next
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Finally
                If Not (IsNothing(xlibRead)) Then xlibRead.Close()
            End Try

        Catch ex As Exception
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Prüft die Berechtigung aus der Benutzerliste, wird in der Registry gespeichert
    '''   (SOFTWARE\Beckhoff\TWinCat-Application\BAZ\User\"username"; Password und PasswordFlags)
    ''' </summary>
    ''' <param name="userName">Benutzername</param>
    ''' <param name="password">Kennwort</param>
    ''' <returns>Rückgabe</returns>
    Public Function Read_UserFromRegistry(ByVal userName As String, ByRef userRights As Integer, ByRef password As String) As Boolean
        ' Reads the user's Password and PasswordFlags values from a fixed key under
        ' HKEY_LOCAL_MACHINE that holds one subkey per user name. The result is True only when the
        ' key opens and both reads succeed; a missing key leaves both ByRef values unchanged.
        Dim blnFlag As Boolean = False

        Try
            blnFlag = readUserregEntrys("SOFTWARE\Beckhoff\TWinCat-Application\BAZ\User\", userName, userRights, password)

        Catch ex As Exception

        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Lists user names as the subkey names of the same key that Read_UserFromRegistry reads from.
    ''' </summary>
    Public Function Get_UserRegistryList(ByRef cUserlist As Collection) As Boolean
        Dim blnFlag As Boolean = False
        Try

            blnFlag = getUserregEntrys("SOFTWARE\Beckhoff\TWinCat-Application\BAZ\User\", cUserlist)

        Catch ex As Exception

        End Try
        Return blnFlag
    End Function

#Region "Registry-Abfragen"

    Private Function readUserregEntrys(ByVal regNode As String, ByVal userName As String, ByRef userRights As Integer, ByRef password As String) As Boolean
        Dim blnFlag As Boolean = False
        Try
            ' OpenSubKey returns Nothing for a missing key and opens the key read-only; Using
            ' disposes the key when one was opened.
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(regNode & userName)
                Try
                    If Not (regKey Is Nothing) Then

                        password = regKey.GetValue("Password")
                        ' Password is assigned first, so if PasswordFlags is not a number the
                        ' password is already replaced but the result is False.
                        userRights = CInt(regKey.GetValue("PasswordFlags"))

                        blnFlag = True
                    End If

                Catch
                End Try
            End Using
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' Appends subkey names to cUserlist without clearing it. The result is True whenever cUserlist
    ''' ends non-empty, even when the key is missing but cUserlist already held items.
    ''' </summary>
    Private Function getUserregEntrys(ByVal regNode As String, ByRef cUserlist As Collection) As Boolean
        Dim blnFlag As Boolean = False
        Try

            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(regNode)

                Try
                    If Not (regKey Is Nothing) Then
                        Dim result() As String = regKey.GetSubKeyNames()

                        For Each strU As String In result
                            cUserlist.Add(strU)
                        Next
                    End If
                    blnFlag = (cUserlist.Count <> 0)

                Catch
                End Try
            End Using

        Catch
        End Try
        Return blnFlag
    End Function

#End Region

#End Region

#Region "Grid- Funktionen"

    ''' <summary>
    ''' Setzt Standardwerte beim Grid
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    Public Sub Grid_SetInternalEditor(ByVal grid As C1TrueDBGrid, Optional ByVal txtEditor As TextBox = Nothing, Optional ByVal cMnu As ContextMenuStrip = Nothing)
        ' Makes one TextBox the editor of every grid column: it removes the border and margin,
        ' takes the filter-bar font when the grid shows a filter bar, and gets cMnu or else the
        ' grid's own context menu. Without a TextBox nothing happens, and errors go to the caller.
        Try
            If Not (txtEditor Is Nothing) Then
                txtEditor.Margin = Nothing
                txtEditor.BorderStyle = BorderStyle.None
                If grid.FilterBar Then
                    txtEditor.Font = grid.FilterBarStyle.Font
                End If
                For Each col As C1DataColumn In grid.Columns
                    col.Editor = txtEditor
                Next
                If Not (cMnu Is Nothing) Then
                    txtEditor.ContextMenuStrip = cMnu
                Else
                    txtEditor.ContextMenuStrip = grid.ContextMenuStrip
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Setzt Standardwerte beim Grid für Locked - Values
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <param name="allowSort">Kann valumn auf sort gesetzt werden</param>
    ''' <param name="fetchRowStyle">Jede Scroll eine neue Zeile zuweisen</param>
    Public Sub Grid_LockedSettings(ByVal grid As C1TrueDBGrid, _
                                         Optional ByVal allowSort As Boolean = False, _
                                         Optional ByVal fetchRowStyle As Boolean = False, _
                                         Optional ByVal alternateRowStyle As Boolean = False, _
                                         Optional ByVal multiSelect As Boolean = False, _
                                         Optional ByVal leaveStyle As Boolean = False, _
                                         Optional ByVal wrapMode As Integer = 0)
        ' Turns the first split into a read-only list: every column is locked, a column whose data
        ' field contains "ID" is hidden, and the rest get the wrap mode and ellipsis trimming.
        ' Sorting, alternating rows and extended multi-select follow the flags, the row marquee is
        ' removed and the cell pointer does not wrap. Unless leaveStyle is set, existing cell
        ' styles are cleared first.
        Try
            With grid
                'Style true locked
                If Not (leaveStyle) Then .ClearCellStyle(CellStyleFlag.AllCells)

                For Each dispCol As C1DisplayColumn In .Splits(0).DisplayColumns
                    dispCol.Locked = True
                    ' Contains is case-sensitive, so fields such as "ProductID" or "IDX" are
                    ' hidden but "Id" stays visible.
                    If dispCol.DataColumn.DataField.Contains("ID") Then
                        dispCol.Visible = False
                    Else
                        Select Case wrapMode
                            ' 0 = No wrap, 1 = Exact wrap, 2 = Smart wrap, 3 = Smart fit
                            Case TextWrapping.Inherit ' (Default) = 0
                                ' wrapMode 0 (TextWrapping.Inherit) resets wrap and trimming to
                                ' the inherited values; any other number is cast to TextWrapping
                                ' as it is. Trimming is set to ellipsis afterwards in both cases.
                                dispCol.Style.ResetWrapText()
                                dispCol.Style.ResetTrimming()
                            Case Else
                                dispCol.Style.Wrap = CType(wrapMode, TextWrapping)
                        End Select
                        dispCol.Style.Trimming = StringTrimming.EllipsisCharacter
                    End If
                Next

                .MarqueeStyle = MarqueeEnum.NoMarquee
                .WrapCellPointer = False
                .AllowSort = allowSort
                .AlternatingRows = alternateRowStyle
                If multiSelect Then
                    .MultiSelect = MultiSelectEnum.Extended
                Else
                    .MultiSelect = MultiSelectEnum.None
                End If
            End With
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' ColNames welche nicht sichtbar sein sollen.
    ''' </summary>
    ''' <param name="grid">C1TrueDBGride</param>
    ''' <param name="colNamesNotVisble">Zu versteckende Spalten durch # getrennt</param>
    Public Sub Grid_SetColNotVisible(ByVal grid As C1TrueDBGrid, Optional ByVal colNamesNotVisble As String = "")
        Try
            If colNamesNotVisble IsNot Nothing AndAlso colNamesNotVisble.Length > 0 Then
                ' Names are matched by substring on the field name enclosed in "#". A leading and
                ' a trailing "#" are added so that the first and last listed names match like the others.
                If Not (colNamesNotVisble.StartsWith("#")) Then
                    colNamesNotVisble = "#" & colNamesNotVisble
                End If
                colNamesNotVisble &= "#"
                ' Example: "Id#Name" becomes "#Id#Name#" and hides the fields named exactly Id or
                ' Name; a field "Nam" stays visible because the match includes both "#" signs, and
                ' letter case must match.
                For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                    If colNamesNotVisble.Contains("#" & dispCol.DataColumn.DataField & "#") Then
                        dispCol.Visible = False
                    End If
                Next

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Setzt alle Grid-Columns auf Autosize und gibt Columnsbreite Retour
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <returns>Geesammte Columnsbreite</returns>
    Public Function Grid_ColAutoSize(ByVal grid As C1TrueDBGrid) As Integer

        ' Autosizes every column of the first split and sums the widths of the visible ones,
        ' adding 20 for each owner-drawn column and 1 for each other column, then the record
        ' selector and, when shown, the vertical scroll bar. Example: two plain visible columns of
        ' 80 and 120, selector 17 and no scroll bar give 80+1+120+1+17 = 219. Any error returns
        ' 100.
        Try
            Grid_ColAutoSize = 0
            For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                dispCol.AutoSize()
                If dispCol.OwnerDraw Then
                    If dispCol.Visible Then
                        ' Owner-drawn columns get 20 extra pixels; hidden columns are autosized
                        ' but not counted.
                        Grid_ColAutoSize += dispCol.Width + 20
                    End If
                Else
                    If dispCol.Visible Then
                        Grid_ColAutoSize += dispCol.Width + 1
                    End If
                End If
            Next
            ' The record selector is always added; the scroll bar width only while the bar is
            ' visible.
            If grid.VScrollBar.Visible Then
                Grid_ColAutoSize += grid.RecordSelectorWidth + grid.VScrollBar.Width
            Else
                Grid_ColAutoSize += grid.RecordSelectorWidth
            End If
        Catch ex As Exception
            Grid_ColAutoSize = 100
        End Try

    End Function


    ''' <summary>
    ''' Setz die Grid-Font-Size
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <returns>Größe:-1=min,0=ok,1=max</returns>
    Public Function Grid_SetDiplayFont(ByVal grid As C1TrueDBGrid) As Integer
        ' Derives the data-row font from the row height: half of RowHeight, held between 10 and
        ' 16. The result tells whether a limit was hit: -1 when raised to 10, 1 when cut to 16,
        ' otherwise 0; e.g. RowHeight 40 gives 20, cut to 16, result 1. Caption and heading keep
        ' their sizes but take the normal style's font family, and columns are autosized
        ' afterwards even when the font step failed.
        Grid_SetDiplayFont = 0
        Try
            With grid

                Dim captionFontSize As Single = .CaptionStyle.Font.Size
                Dim headingFontSize As Single = .HeadingStyle.Font.Size
                ' CInt rounds half the row height before it becomes the font size; e.g. RowHeight
                ' 23 gives 11.5, rounded to 12.
                Dim rowFontSize As Single = CInt(.RowHeight * 0.5)

                If rowFontSize < 10 Then
                    rowFontSize = 10 : Grid_SetDiplayFont = -1
                ElseIf rowFontSize > 16 Then
                    rowFontSize = 16 : Grid_SetDiplayFont = 1
                End If

                .Styles("Normal").Font = New Font(.Styles("Normal").Font.FontFamily, rowFontSize, FontStyle.Regular)
                .CaptionStyle.Font = New Font(.Styles("Normal").Font.FontFamily, captionFontSize)
                .HeadingStyle.Font = New Font(.Styles("Normal").Font.FontFamily, headingFontSize)
            End With
        Catch
        End Try
        Try
            For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                dispCol.AutoSize()
            Next
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Setzt die Fontgrößen und Zeilenhöhen der Grid-Komponente
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <param name="fontSize">FontSize</param>
    ''' <param name="setValues">set Font-Values new</param>
    ''' <returns>1 = Font gesetzt, 0 = nicht gesetzt</returns>
    Public Function Grid_SetDiplayFont(ByVal grid As C1TrueDBGrid, _
                                       ByVal fontSize As String, _
                                       Optional ByVal setValues As Boolean = False, _
                                       Optional ByVal fixRow As Integer = 0, _
                                       Optional ByVal fixColHeader As Integer = 0, _
                                       Optional ByVal fixCaption As Integer = 0) As Integer
        ' Applies up to three sizes taken from fontSize split on SPLIT_CHARS: rows, column
        ' headers, caption. Missing or non-numeric parts fall back to DefFontSize, 10 and 10. It
        ' runs only when FixedRowSize is set or setValues forces it; otherwise it returns 0 and
        ' changes nothing. Each height is a fixed value when given, or the size times 1.9; the
        ' result is 1 when any size was applied.
        Grid_SetDiplayFont = 0
        Try
            Dim iFont(2) As Single

            If BaseGridDisplFormat.FixedRowSize Or setValues Then
                Dim arrFont As Object

                If fontSize.Length > 0 Then
                    arrFont = fontSize.Split(SPLIT_CHARS)
                    ' Each slot first gets its default and is then overwritten by the matching
                    ' part, so "12" alone still sets headers and caption to 10.
                    For i As Integer = 0 To 2
                        Select Case i
                            Case 0
                                iFont(0) = BaseGridDisplFormat.DefFontSize
                            Case 1
                                iFont(1) = 10
                            Case 2
                                iFont(2) = 10
                        End Select

                        ' arrFont is declared as Object, so Length and the indexing are bound at
                        ' run time.
                        If i < arrFont.Length Then
                            If IsNumeric(arrFont(i)) Then
                                iFont(i) = CSng(arrFont(i))
                            End If
                        End If
                    Next
                Else
                    iFont(0) = BaseGridDisplFormat.DefFontSize
                    iFont(1) = 10
                    iFont(2) = 10
                End If

                ' Es sind alle drei Fonts einzustellen
                With grid
                    Try
                        If iFont(0) > 0 Then
                            .Font = New Font(.Font.FontFamily, iFont(0), .Font.Style)
                            If fixRow > 0 Then
                                .RowHeight = fixRow
                            Else
                                ' The height is the font size plus 90 percent of it; e.g. "12;9"
                                ' gives rows 22.8, headers 17.1 and caption 19 before they are
                                ' stored.
                                .RowHeight = iFont(0) + (iFont(0) * 0.9)
                            End If
                            Grid_SetDiplayFont = 1
                        End If
                    Catch
                    End Try
                    Try
                        If iFont(1) > 0 Then
                            .HeadingStyle.Font = New Font(.HeadingStyle.Font.FontFamily, iFont(1), .HeadingStyle.Font.Style)
                            If fixColHeader > 0 Then
                                .Splits(0).ColumnCaptionHeight = fixColHeader
                            Else
                                .Splits(0).ColumnCaptionHeight = iFont(1) + (iFont(1) * 0.9)
                            End If

                            Grid_SetDiplayFont = 1
                        End If
                    Catch
                    End Try
                    Try
                        If iFont(2) > 0 Then
                            .CaptionStyle.Font = New Font(.CaptionStyle.Font.FontFamily, iFont(2), .CaptionStyle.Font.Style)
                            If fixCaption <> 0 Then
                                .CaptionHeight = fixCaption
                            Else
                                .CaptionHeight = iFont(2) + (iFont(2) * 0.9)
                            End If

                            Grid_SetDiplayFont = 1
                        End If
                    Catch
                    End Try

                End With
            End If
        Catch
        End Try

    End Function


    ''' <summary>
    ''' Setz die Selection-Mode, der Grid-Gomponente MultiSelect
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <param name="multiSelect">setzt auf "extended" oder "none"</param>
    Public Sub Grid_SetMultiSelect(ByVal grid As C1TrueDBGrid, ByVal multiSelect As Boolean)
        ' True gives extended multi-row selection, False none; errors are swallowed.
        Try
            With grid
                If multiSelect Then
                    .MultiSelect = MultiSelectEnum.Extended
                Else
                    .MultiSelect = MultiSelectEnum.None
                End If
            End With
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Richtet die Column -Überschriften in richtiger Sprache ein
    ''' </summary>
    ''' <param name="grid">Grid-Delegate</param>
    ''' <param name="cBase">app-Data</param>
    ''' <param name="preText">Preset des Resourcen-Filenamens</param>
    Public Sub Grid_GetColumnsText(ByVal grid As C1TrueDBGrid, ByRef cBase As ProjNetMain.clsAppData, Optional ByVal preText As String = "~Column")
        ' Sets each column caption of the first split from cBase.resStr, keyed by the data field,
        ' with preText & "-" & field as the second argument. An empty preText becomes "~Column",
        ' extended by "~" and the DataMember when one is set; e.g. DataMember "Orders" and field
        ' "Qty" give "~Column~Orders-Qty".
        Try
            If preText.Length = 0 Then
                preText = "~Column"
                If grid.DataMember.Length > 0 Then
                    preText &= "~" & grid.DataMember
                End If
            End If
            For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                grid.Columns.Item(dispCol.DataColumn.DataField).Caption = cBase.resStr(dispCol.DataColumn.DataField, preText & "-" & dispCol.DataColumn.DataField)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Richtet die Column -Überschriften in richtiger Sprache ein
    ''' </summary>
    ''' <param name="grid">Grid-Delegate</param>
    ''' <param name="cBuild">app-Data</param>
    ''' <param name="preText">Preset des Resourcen-Filenamens</param>
    Public Sub Grid_GetColumnsText(ByVal grid As C1TrueDBGrid, ByRef cBuild As ProjNetMain.clsConnBuilder, Optional ByVal preText As String = "~Column")

        ' Same captions as the clsAppData overload, looked up through the clsConnBuilder instead.
        Try
            If preText.Length = 0 Then
                preText = "~Column"
                If grid.DataMember.Length > 0 Then
                    preText &= "~" & grid.DataMember
                End If
            End If
            For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                grid.Columns.Item(dispCol.DataColumn.DataField).Caption = cBuild.resStr(dispCol.DataColumn.DataField, preText & "-" & dispCol.DataColumn.DataField)
            Next
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Schreibt den Captiontext
    ''' </summary>
    ''' <param name="grid">Grid-Delegate</param>
    ''' <param name="value">Value as Integer or String</param>
    ''' <param name="addTextSingular">Add text</param>
    ''' <param name="addTextPlural">Add plural text if Value > 1</param>
    Public Sub Grid_WriteCaptiontext(ByVal grid As C1TrueDBGrid, ByVal value As Object, _
                                     ByVal addTextSingular As String, _
                                     Optional ByVal addTextPlural As String = "", _
                                     Optional ByVal writeToSplitCaption As Boolean = False)
        ' Builds the caption from the first space-separated word of the current caption plus a
        ' count. Without a plural text, or for a String value, a value of 0 or more gives "word /
        ' value singular" and a negative one the singular text alone. With a plural text and a
        ' number: above 1 uses the plural, exactly 1 the singular, below 0 the singular alone and
        ' 0 the first word only; e.g. caption "Orders / 3 items", value 5 and "item"/"items" give
        ' "Orders / 5 items".
        Try
            Dim tmpStr() As String = grid.Caption.Split(" ")
            Dim tmpCaption As String
            If addTextPlural.Length = 0 OrElse value.GetType Is GetType(String) Then
                ' A String value is compared as a number here, so text that is not numeric throws
                ' and is passed to the caller.
                If value >= 0 Then
                    tmpCaption = tmpStr(0) & " / " & value & " " & addTextSingular
                Else
                    tmpCaption = addTextSingular
                End If
            Else
                If value > 1 Then
                    tmpCaption = tmpStr(0) & " / " & Convert.ToString(value) & " " & addTextPlural
                ElseIf value = 1 Then
                    tmpCaption = tmpStr(0) & " / " & Convert.ToString(value) & " " & addTextSingular
                ElseIf value < 0 Then
                    tmpCaption = addTextSingular
                Else
                    tmpCaption = tmpStr(0)
                End If
            End If
            If writeToSplitCaption Then
                grid.Splits(0).Caption = tmpCaption
            Else
                grid.Caption = tmpCaption
            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Setzt die Standardwerte der Schema Komponente
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <param name="colorSchemaData">aktuelles Colorschema</param>
    ''' <param name="firstStart">ob die Farbe "erstmalig" gesetzt werden soll</param>
    ''' <param name="captionText">Grid - Captiontext</param>
    ''' <param name="captionHeight">Grid - Captionheight</param>
    Public Sub Grid_SetToColorSchema(ByRef grid As C1TrueDBGrid, _
                                     ByVal colorSchemaData As clsColorSchema, _
                                     Optional ByVal firstStart As Boolean = False, _
                                     Optional ByVal captionText As String = "", _
                                     Optional ByVal captionHeight As Integer = 0, _
                                     Optional ByVal withCellStyle As Boolean = False, _
                                     Optional ByVal fontSize As String = "", _
                                     Optional ByVal alternatingRowColor As Integer = 0)

        ' Applies a color schema in a fixed order: clear cell styles, switch to the custom visual
        ' style, row sizing from FixedRowSize, optional first-start fonts and heights, optional
        ' font sizes, then back, caption, split caption, heading, odd and even row, per-column
        ' heading, highlight, selection and filter-bar colors, and optionally a current-cell
        ' style. The BaseGridDisplFormat colors go to getDataFromSchema as the trailing fallback
        ' argument throughout.
        Try
            Dim curSetten As clsMySettings = Nothing

            With grid
                ' Style True locked
                .ClearCellStyle(CellStyleFlag.AllCells)

                .VisualStyle = VisualStyle.Custom

                If BaseGridDisplFormat.FixedRowSize Then
                    .AllowRowSizing = RowSizingEnum.None
                Else
                    .AllowRowSizing = RowSizingEnum.AllRows
                End If
                Dim gradientM As GradientModeEnum
                Try
                    ' A GradientMode that cannot be cast falls back to backward diagonal, and the
                    ' same mode is used for caption, split caption and headings.
                    gradientM = CType(BaseGridDisplFormat.GradientMode, GradientModeEnum)
                Catch
                    gradientM = GradientModeEnum.BackwardDiagonal
                End Try

                If firstStart Then
                    ' The normal font is taken from half the current row height before RowHeight
                    ' is replaced from the schema a few lines below.
                    .Styles("Normal").Font = New Font(.Styles("Normal").Font.FontFamily, CInt(.RowHeight * 0.5), FontStyle.Regular)
                    .Styles("Normal").BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEBACKCOLOR)
                    .Styles("Normal").BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEBACKCOLOR2)
                    .Styles("Normal").ForeColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEFORECOLOR)
                    ' weitere VaribalenTypen
                    ' hier kommen einstellungen als Ressourcen, welche eher unveränderlich sind
                    .Font = New Font(.Styles("Normal").Font.FontFamily, BaseGridDisplFormat.DefFontSize)
                    .CaptionStyle.Font = New Font(.Styles("Normal").Font.FontFamily, 10)
                    .HeadingStyle.Font = New Font(.Styles("Normal").Font.FontFamily, 10)
                    .RowHeight = CInt(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.START_ROWHEIGHT))
                    .CaptionHeight = CInt(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.START_CAPTIONHEIGHT))
                    .Splits(0).ColumnCaptionHeight = CInt(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.START_CAPTIONHEIGHT))
                    .FetchRowStyles = False
                    .AlternatingRows = False
                    .MarqueeStyle = MarqueeEnum.HighlightRow
                End If
                ' Runs after the first-start heights so explicit sizes from fontSize override
                ' them; firstStart is passed as setValues, so on first start the sizes apply even
                ' when FixedRowSize is off.
                If fontSize.Length > 0 Then
                    Grid_SetDiplayFont(grid, fontSize, firstStart)
                End If

                .BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.BACKCOLOR)
                If captionText.Length > 0 Then
                    .Caption = captionText
                End If
                If captionHeight > 0 Then
                    .CaptionHeight = captionHeight
                End If
                .CaptionStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridCaptionColor)
                .CaptionStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2, , , BaseGridDisplFormat.DefaultGridCaptionColor2)

                .CaptionStyle.GradientMode = gradientM
                .CaptionStyle.Borders.BorderType = BorderTypeEnum.NoBorders

                .Splits(0).CaptionStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridSplitCaptionColor)
                .Splits(0).CaptionStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2, , , BaseGridDisplFormat.DefaultGridSplitCaptionColor2)
                .Splits(0).CaptionStyle.GradientMode = gradientM
                .Splits(0).CaptionStyle.Borders.BorderType = BorderTypeEnum.NoBorders

                .HeadingStyle.GradientMode = gradientM
                .HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                .HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR2, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor2)
                .HeadingStyle.Borders.BorderType = BorderTypeEnum.NoBorders

                .OddRowStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEBACKCOLOR)
                .OddRowStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEBACKCOLOR2)
                ' die alternativ farben
                If alternatingRowColor = 0 Then
                    ' alternatingRowColor 0 takes the schema's alternate color with the
                    ' DisplFormat fallback; any other value is a signed ARGB integer used
                    ' directly.
                    .EvenRowStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR, , , BaseGridDisplFormat.DefaultGridAlternatingRowColor)
                Else
                    .EvenRowStyle.BackColor = Color.FromArgb(alternatingRowColor)
                End If
                ' BackColor2 copies BackColor, so even rows show one plain color.
                .EvenRowStyle.BackColor2 = .EvenRowStyle.BackColor


                ' ColumnStyle
                Try
                    ' Any error in this block, including a failed WRAPMODE lookup, skips the
                    ' remaining columns but not the row, highlight and filter styles after it.
                    Dim iWrap As Integer = CInt(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.WRAPMODE))
                    For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                        dispCol.HeadingStyle.Borders.BorderType = BorderTypeEnum.NoBorders
                        dispCol.HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                        dispCol.HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR2, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor2)
                        dispCol.HeadingStyle.ResetWrapText()
                        dispCol.HeadingStyle.Trimming = StringTrimming.EllipsisCharacter
                        dispCol.Style.VerticalAlignment = AlignVertEnum.Center
                        ' 0 = No wrap, 1 = Exact wrap, 2 = Smart wrap, 3 = Smart fit
                        If iWrap Then
                            ' A nonzero wrap value is cast to TextWrapping; zero resets wrap and
                            ' trimming before the ellipsis trimming is set again.
                            dispCol.Style.Wrap = CType(iWrap, TextWrapping)
                        Else
                            dispCol.Style.ResetWrapText()
                            dispCol.Style.ResetTrimming()
                        End If
                        dispCol.Style.Trimming = StringTrimming.EllipsisCharacter
                        dispCol.AutoSize()
                    Next
                Catch
                End Try
                ' RowStyle
                .HeadingStyle.GradientMode = gradientM
                .HighLightRowStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWHEIGHLIGHTCOLOR, , , BaseGridDisplFormat.DefaultGridHighlightRowColor)
                .HighLightRowStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWHEIGHLIGHTCOLOR2, , , BaseGridDisplFormat.DefaultGridHighlightRowColor2)
                ' Highlighted rows always draw their text in blue, independent of the schema.
                .HighLightRowStyle.ForeColor = Color.Blue
                .HighLightRowStyle.GradientMode = GradientModeEnum.None
                .SelectedStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWSELECTCOLOR, , , BaseGridDisplFormat.DefaultGridSelectedRowColor)
                .SelectedStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWSELECTCOLOR2, , , BaseGridDisplFormat.DefaultGridSelectedRowColor2)
                .SelectedStyle.ForeColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEFORECOLOR)
                .SelectedStyle.GradientMode = GradientModeEnum.None
                .FilterBarStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FILTERLINECOLOR, , , BaseGridDisplFormat.DefaultGridFilterBarColor)
                .FilterBarStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FILTERLINECOLOR2, , , BaseGridDisplFormat.DefaultGridFilterBarColor2)
                .FilterBarStyle.GradientMode = GradientModeEnum.None
                .FilterBarStyle.Borders.BorderType = BorderTypeEnum.NoBorders
                .FilterWatermarkStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FILTERLINECOLOR, , , BaseGridDisplFormat.DefaultGridFilterBarColor)
                .FilterWatermarkStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FILTERLINECOLOR2, , , BaseGridDisplFormat.DefaultGridFilterBarColor2)
                .FilterWatermarkStyle.GradientMode = GradientModeEnum.None

                .OddRowStyle.GradientMode = GradientModeEnum.None
                .EvenRowStyle.GradientMode = GradientModeEnum.None
                If withCellStyle Then
                    Dim currentCellStyle As New Style()
                    currentCellStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR, , , BaseGridDisplFormat.DefaultGridSelectedCellColor)
                    currentCellStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR2, , , BaseGridDisplFormat.DefaultGridSelectedCellColor2)
                    currentCellStyle.GradientMode = GradientModeEnum.None
                    currentCellStyle.VerticalAlignment = AlignVertEnum.Center
                    ' The current-cell style is built fresh on each call and added after the
                    ' ClearCellStyle at the top of the method.
                    .AddCellStyle(CellStyleFlag.CurrentCell, currentCellStyle)
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' setzt den Grid - Selected status
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    ''' <param name="colorSchemaData">aktuelles Colorschema</param>
    Public Sub Grid_SetSelected(ByVal grid As C1TrueDBGrid, _
                                ByVal colorSchemaData As clsColorSchema, _
                                ByVal selected As Boolean)
        ' Marks a grid as selected by coloring its heading style. Selected uses MAINCOLOR with
        ' MAINCOLORVAL, or MAINCOLORVAL for both when EDITABLECOLOR is zero; not selected restores
        ' the column-caption pair, or the first caption color twice when EDITABLECOLOR is zero. In
        ' both cases every column's own heading style is then set back to the normal caption pair.
        Try
            With grid

                If selected Then
                    If colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.EDITABLECOLOR) <> 0 Then
                        .HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.MAINCOLORVAL)
                        .HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.MAINCOLOR)
                    Else
                        .HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.MAINCOLORVAL)
                        .HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.MAINCOLORVAL)
                    End If

                Else
                    If colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.EDITABLECOLOR) <> 0 Then
                        .HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                        .HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR2, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor2)
                    Else
                        .HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                        .HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                    End If
                End If
                For Each dispCol As C1DisplayColumn In .Splits(0).DisplayColumns
                    dispCol.HeadingStyle.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor)
                    dispCol.HeadingStyle.BackColor2 = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR2, , , BaseGridDisplFormat.DefaultGridColumnCaptionColor2)
                Next
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Löscht alle Text aus der Tabulator - Filterbar und setzt den Watermarktext neu
    ''' </summary>
    ''' <param name="grid">Grid - Objekt</param>
    Public Sub Grid_DelTabFilterbar(ByVal grid As C1TrueDBGrid, _
                                    Optional ByVal filterWatermark As String = "-", _
                                    Optional ByVal txtEditor As TextBox = Nothing)
        ' Commits pending edits with UpdateData, then clears the filter text of every column that
        ' has one and gives those columns the watermark; columns without a filter keep their
        ' current watermark. A Nothing or empty watermark becomes an empty string, the optional
        ' editor TextBox is emptied too, and errors go to the caller.
        Try
            Dim watermarkTxt As String
            If filterWatermark IsNot Nothing AndAlso filterWatermark.Length > 0 Then
                watermarkTxt = filterWatermark
            Else
                watermarkTxt = ""
            End If
            grid.UpdateData()
            ' über alle columns

            For Each col As C1DataColumn In grid.Columns
                If col.FilterText.Length > 0 Then
                    col.FilterWatermark = watermarkTxt
                    col.FilterText = ""
                End If
            Next
            If txtEditor IsNot Nothing Then
                If txtEditor.Text.Length > 0 Then txtEditor.Text = ""
            End If

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Dialog (File/Folder)"

    ''' <summary>
    ''' holt einen Pfad aus einem OpenFile Dialog
    ''' </summary>
    ''' <param name="setPath">Initial path</param>
    ''' <param name="selPath">referenced selected path</param>
    ''' <param name="descr">Description text</param>
    ''' <param name="withMakeNewFolder">show make new folder button</param>
    ''' <returns>true for Ok, selected new Path</returns>
    Public Function getFolderPath(ByVal setPath As String, ByRef selPath As Object, _
                                  Optional ByVal descr As String = "Select folder", _
                                  Optional ByVal withMakeNewFolder As Boolean = False, _
                                  Optional ByVal selFullPath As Boolean = True) As Boolean
        ' Shows a folder browser starting at setPath, or at selPath when setPath is empty, with
        ' the start folder repeated in the description. On OK selPath gets the chosen folder,
        ' either in full or with setPath & "\" removed; e.g. setPath "C:\Data" and choice
        ' "C:\Data\Run1" give "Run1". Cancel leaves selPath as it was and returns False.
        Dim blnFlag As Boolean = False
        Try
            Using fbd As New FolderBrowserDialog
                If setPath.Length > 0 Then
                    fbd.SelectedPath = setPath
                Else
                    ' With an empty setPath a Nothing selPath makes ToString throw, and the method
                    ' returns False without showing a dialog.
                    fbd.SelectedPath = selPath.ToString()
                End If
                fbd.Description = descr & ControlChars.CrLf & ControlChars.CrLf & fbd.SelectedPath
                fbd.ShowNewFolderButton = withMakeNewFolder
                Dim dlgResult As DialogResult = fbd.ShowDialog

                If dlgResult = Windows.Forms.DialogResult.OK Then
                    If selFullPath Then
                        selPath = fbd.SelectedPath
                    Else
                        ' A choice outside setPath contains no "setPath\" text, so the full path
                        ' comes back unchanged.
                        selPath = fbd.SelectedPath.Replace(setPath & "\", "")
                    End If
                    blnFlag = True
                End If
            End Using
        Catch
        End Try
        Return blnFlag
    End Function

    ''' <summary>
    ''' holt einen Dateinamen aus einem OpenFile Dialog
    ''' </summary>
    ''' <param name="setPath">Initial path</param>
    ''' <param name="selFilePath">referenced selected path</param>
    ''' <param name="filter">Type filter (e.g. *.txt|*.txt|All|*.*)</param>
    ''' <param name="descr">Description text</param>
    ''' <returns>true for Ok, selected new Path</returns>
    Public Function getFilePath(ByVal setPath As String, ByRef selFilePath As Object, _
                                ByVal filter As String, _
                                Optional ByVal descr As String = "Select file", _
                                Optional ByVal selFullPath As Boolean = True, _
                                Optional ByVal getRelativOnSetPath As Boolean = False) As Boolean
        ' Shows a single-select open-file dialog starting in setPath. On OK with a file name,
        ' selFilePath gets the full path, or with selFullPath False just the file name; the result
        ' is True in both cases.
        Dim blnFlag As Boolean = False
        Try
            Using fbd As New OpenFileDialog
                Dim dlgResult As DialogResult
                With fbd
                    .Filter = filter
                    .Title = descr
                    .InitialDirectory = setPath
                    .Multiselect = False
                    dlgResult = .ShowDialog
                End With

                If dlgResult = Windows.Forms.DialogResult.OK AndAlso fbd.FileName.Length > 0 Then
                    ' ergebnis übergeben
                    If selFullPath Then
                        selFilePath = fbd.FileName
                    Else
                        If getRelativOnSetPath Then
                            ' With getRelativOnSetPath the name is stored only when the full path
                            ' contains setPath, ignoring case; otherwise selFilePath keeps its old
                            ' value although the result is still True.
                            If fbd.FileName.ToLower.Contains(setPath.ToLower) Then selFilePath = fbd.SafeFileName
                        Else
                            selFilePath = fbd.SafeFileName
                        End If
                    End If
                    blnFlag = True
                Else
                    blnFlag = False
                End If
            End Using
        Catch
        End Try
        Return blnFlag
    End Function

#End Region

#Region "Formularaufbau Meldungen( MsgBox/ Hinweistext / ...)"

    ''' <summary>
    ''' Erzeugt eine modale Fragestellung  - Rückgabe Ok True / False = Nein
    ''' </summary>
    ''' <param name="cBase">Frameworkbasis</param>
    ''' <param name="strQuestion">Fragetext</param>
    ''' <param name="captionText">Überschrift</param>
    ''' <param name="headerText">Zusatz</param>
    ''' <param name="yesText">Ersetzungstext zu Ja</param>
    ''' <param name="noText">Ersetzungstext zu Nein</param>
    ''' <returns>bool Retval True=Ja Del</returns>
    Public Function questionAndAnswer(ByVal cBase As clsAppData, ByVal strQuestion As String, _
                                      Optional ByVal captionText As String = Nothing, _
                                      Optional ByVal headerText As String = "Question", _
                                      Optional ByVal yesText As String = Nothing, _
                                      Optional ByVal noText As String = Nothing) As System.Windows.Forms.DialogResult
        ' Fills a MyQuestionBox.labeltext with header, caption, question and button texts, shows
        ' the box modally and returns its DialogResult. Button texts default to cBase.resStr of
        ' "Ja" and "Nein". Any failure returns No, so callers act only on an explicit answer.
        Dim retval As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.No
        Try
            Dim infotext As New MyQuestionBox.labeltext()
            Try
                infotext.DialogHeader = headerText
                infotext.DialogCaption = captionText
                infotext.DialogText(0) = strQuestion

                If yesText Is Nothing Then
                    infotext.ButtonText(0) = cBase.resStr("Ja")
                Else
                    infotext.ButtonText(0) = yesText
                End If

                If noText Is Nothing Then
                    infotext.ButtonText(1) = cBase.resStr("Nein")
                Else
                    infotext.ButtonText(1) = noText
                End If

                infotext.NoAbortKey = True
                infotext.ShowInTaskBar = True
                Dim meldebox As New MyQuestionBox(infotext)
                meldebox.ShowDialog()
                retval = meldebox.DialogResult
                meldebox.Dispose()
            Catch
            End Try

        Catch ex As Exception
        End Try
        Return retval
    End Function
    ''' <summary>
    ''' Open non-modal hint boxes keyed by OwnerSign, so a new hint with the same sign replaces the
    ''' one still on screen.
    ''' </summary>
    Private noModalQuestionBoxes As New Dictionary(Of String, MyQuestionBox)

    ''' <summary>
    ''' Without Owner the hint is modal and disposed after closing. With Owner it is shown
    ''' non-modally; a box already stored under the same OwnerSign is disposed and removed first,
    ''' and the new box takes its place. displayTime goes to the MyQuestionBox constructor as it is.
    ''' </summary>
    Public Sub ShowHintMsgBox(ByVal hintText As String, _
                              Optional ByVal captionText As String = Nothing, _
                              Optional ByVal headerText As String = "Hint", _
                              Optional ByVal Owner As System.Windows.Forms.IWin32Window = Nothing, _
                              Optional ByVal OwnerSign As String = "$1000$", _
                              Optional ByVal displayTime As Integer = 20)

        Dim MeldungsBox As MyQuestionBox = Nothing

        Try

            MeldungsBox = New MyQuestionBox(hintText, headerText, captionText, "Ok", displayTime, True)

            If Owner Is Nothing Then
                MeldungsBox.ShowDialog()
                MeldungsBox.Dispose()

            Else
                If noModalQuestionBoxes IsNot Nothing Then
                    ' Disposing the old box may throw if it was already closed; the entry is
                    ' removed either way, so the Add below cannot hit a duplicate key.
                    If noModalQuestionBoxes.ContainsKey(OwnerSign) Then
                        Try
                            noModalQuestionBoxes.Item(OwnerSign).Dispose()
                        Catch ex As Exception
                        End Try
                        noModalQuestionBoxes.Remove(OwnerSign)
                    End If

                    MeldungsBox.Show(Owner)

                    Try
                        If noModalQuestionBoxes Is Nothing Then
                            noModalQuestionBoxes = New Dictionary(Of String, MyQuestionBox)
                        End If

                        noModalQuestionBoxes.Add(OwnerSign, MeldungsBox)
                    Catch

                    End Try

                Else
                    MeldungsBox.Show(Owner)
                End If
            End If

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Meldung in der Dialogbox anzeigen
    ''' </summary>
    ''' <param name="hintText">anzuzeigender Text</param>
    ''' <param name="captionText">anzuzeigende Zusatzüberschrift</param>
    ''' <param name="headerText">anzuzeigende Überschrift</param>
    Public Sub ShowHint(ByVal hintText As String, _
                                 Optional ByVal captionText As String = Nothing, _
                                 Optional ByVal headerText As String = "Message from internal function:", _
                                 Optional ByVal nonModal As Boolean = True)

        Dim MeldungsBox As MyQuestionBox = Nothing

        Try
            If Not (hintText.Contains(ControlChars.CrLf)) Then
                ' A single-line text longer than 55 characters is cut to 52 plus "...", so at most
                ' 55 characters show; text with CR LF is kept whole.
                If hintText.Length > 55 Then
                    hintText = Left(hintText, 52) & "..."
                End If
            End If
            If Not (nonModal) Then
                MeldungsBox = New MyQuestionBox(hintText, headerText, captionText, "Ok", 60, True)
                MeldungsBox.ShowDialog()
                MeldungsBox.Dispose()

            Else
                ' The non-modal box, the default, is left open with no reference kept here, unlike
                ' ShowHintMsgBox, which tracks its boxes by OwnerSign.
                MeldungsBox = New MyQuestionBox(hintText, headerText, captionText, "Ok", 60, True)
                MeldungsBox.Show()
            End If

        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Beckhoff - Registry"

    ''' <summary>
    ''' Reads valKey from a key under HKEY_LOCAL_MACHINE\Software built from folder, section and an
    ''' optional subKey, converting it to the runtime type of the value passed in: Byte, Boolean,
    ''' Integer, Double or String. A missing key resets value to that type's zero or an empty
    ''' string, while a value of another type is left unchanged. The result is 0 normally and 1 when
    ''' anything throws, including a Nothing value, whose GetType fails.
    ''' </summary>
    Public Function GetSoftwareBeckhoffRegistryData(ByVal folder As String, ByVal section As String, ByVal subKey As String, _
                                                    ByVal valKey As String, ByRef value As Object) As Integer
        GetSoftwareBeckhoffRegistryData = 0
        Try
            Dim tmpType As System.Type = value.GetType

            Dim sSubKey As String = "Software\Beckhoff\" & folder & "\" & section
            If subKey.Length > 0 Then
                sSubKey &= "\" & subKey
            End If

            Dim RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(sSubKey)

            If RegKey Is Nothing Then
                If tmpType Is GetType(Byte) Then
                    value = CByte(0)
                ElseIf tmpType Is GetType(Boolean) Then
                    value = CBool(0)
                ElseIf tmpType Is GetType(Integer) Then
                    value = CInt(0)
                ElseIf tmpType Is GetType(Integer) Then
                    value = CInt(0)
                ElseIf tmpType Is GetType(Double) Then
                    value = CDbl(0)
                ElseIf tmpType Is GetType(String) Then
                    value = ""
                End If
            Else

                If tmpType Is GetType(Byte) Then
                    value = CByte(RegKey.GetValue(valKey, CByte(0)))
                ElseIf tmpType Is GetType(Boolean) Then
                    value = CBool(RegKey.GetValue(valKey, False))
                ElseIf tmpType Is GetType(Integer) Then
                    value = CInt(RegKey.GetValue(valKey, 0))
                ElseIf tmpType Is GetType(Integer) Then
                    value = CInt(RegKey.GetValue(valKey, 0))
                ElseIf tmpType Is GetType(Double) Then
                    value = CDbl(RegKey.GetValue(valKey, 0))
                ElseIf tmpType Is GetType(String) Then
                    Dim val As String = ""
                    ' For String the fallback 0 passes through CStr, so a missing value gives "0",
                    ' while a missing key gives an empty string.
                    val = CStr(RegKey.GetValue(valKey, 0))
                    value = val
                End If

                RegKey.Close()
            End If
        Catch ex As Exception
            GetSoftwareBeckhoffRegistryData = 1
        End Try

        Return GetSoftwareBeckhoffRegistryData
    End Function


    ''' <summary>
    ''' Opens the same key path writable and stores value; SetValue chooses the registry value kind
    ''' from the runtime type. A missing key is not created and the result is still 0; 1 means an
    ''' exception, for example when write access is denied.
    ''' </summary>
    Public Function SetSoftwareBeckhoffRegistryData(ByVal folder As String, ByVal section As String, ByVal subKey As String, _
                                                    ByVal valKey As String, ByVal value As Object) As Integer
        SetSoftwareBeckhoffRegistryData = 0
        Try
            Dim tmpType As System.Type = value.GetType

            Dim sSubKey As String = "Software\Beckhoff\" & folder & "\" & section
            If subKey.Length > 0 Then
                sSubKey &= "\" & subKey
            End If

            Dim RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(sSubKey, True)

            If Not (RegKey Is Nothing) Then
                RegKey.SetValue(valKey, value)
                RegKey.Close()
            End If
        Catch ex As Exception
            SetSoftwareBeckhoffRegistryData = 1
        End Try
    End Function


    ' --- Reduziertes Optimierungspaket (von Beckhoff ohne Lst. Exzenter)
    Public Function GetRegState_OptiFull() As Boolean
        ' True only when the value SysId5 under the application's Hardware-Settings key equals the
        ' system ID from GetRegCode_TwinCAT after ROTcode with 5 rounds, digit shift 3 and letter
        ' shift 13. A missing key, an empty system ID, a mismatch or an error from ROTcode gives
        ' False.
        Dim blnFlag As Boolean = False
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TwinCAT-Application\Hardware-Settings")
            If Not (regKey Is Nothing) Then
                Dim lCode, tCode As String
                lCode = regKey.GetValue("SysId5", 0)
                tCode = GetRegCode_TwinCAT()
                ' AndAlso ensures ROTcode is not called for an empty system ID.
                If tCode.Length > 0 AndAlso lCode = ROTcode(tCode, 5, 3, 13) Then
                    blnFlag = True
                End If
            End If
        Catch
        End Try
        Return blnFlag
    End Function

    Public Function GetRegCode_TwinCAT() As String
        ' Returns the SysId value, or an empty string when the key or the value is missing.
        GetRegCode_TwinCAT = ""
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TwinCAT\System")
            If Not (regKey Is Nothing) Then
                GetRegCode_TwinCAT = regKey.GetValue("SysId", "")
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Reads ExclusiveAsyncDelay from the Jet 4.0 engine key; 0 when the key or value is missing or
    ''' cannot be converted.
    ''' </summary>
    Public Function GetRegState_MSJet_AsyncDelay() As Long
        GetRegState_MSJet_AsyncDelay = 0
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Jet\4.0\Engines\Jet 4.0")
            If Not (regKey Is Nothing) Then
                GetRegState_MSJet_AsyncDelay = CLng(regKey.GetValue("ExclusiveAsyncDelay", 0))
            End If
        Catch
        End Try
    End Function

#End Region

#Region "Codierung"

    ''' <summary>
    ''' Shifts letters and digits from the third character on: each of rcode rounds moves A–Z and
    ''' a–z forward by alphaRot within 26 letters and 0–9 by numRot within ten, leaving other
    ''' characters and the first two unchanged. Afterwards the characters from the third on are
    ''' swapped in pairs, third with fourth, fifth with sixth, a final odd one staying put. Example
    ''' with the defaults: "xy1A2" turns into "xy6N7" and then "xyN67".
    ''' </summary>
    Public Function ROTcode(ByVal Text As String, _
                            Optional ByVal rcode As Integer = 1, _
                            Optional ByVal numRot As Integer = 5, _
                            Optional ByVal alphaRot As Integer = 13) As String
        Dim count As Integer
        Dim iCounter As Integer
        Dim ActChar As Byte
        Dim RefVal As Byte
        Dim iMax As Integer

        ROTcode = Text
        For count = 1 To rcode
            iMax = Len(ROTcode)
            ' Starting at 3 keeps the first two characters, in 1-based Mid positions, out of the
            ' rotation and of the swap.
            For iCounter = 3 To iMax
                ActChar = CByte(Asc(Mid(ROTcode, iCounter, 1)))
                Select Case ActChar
                    Case 65 To 90
                        RefVal = 65
                        ' Example: "Y" with shift 13 gives (89-65+13) Mod 26 = 11, plus 65 = 76,
                        ' "L".
                        ActChar = CByte(((ActChar - RefVal + alphaRot) Mod 26) + RefVal)
                        Mid(ROTcode, iCounter, 1) = Convert.ToChar(ActChar)
                    Case 97 To 122
                        RefVal = 97
                        ActChar = CByte(((ActChar - RefVal + alphaRot) Mod 26) + RefVal)
                        Mid(ROTcode, iCounter, 1) = Convert.ToChar(ActChar)
                    Case 48 To 57
                        RefVal = 48
                        ' Example: "8" with shift 5 gives (56-48+5) Mod 10 = 3, plus 48 = 51, "3".
                        ActChar = CByte(((ActChar - RefVal + numRot) Mod 10) + RefVal)
                        Mid(ROTcode, iCounter, 1) = Convert.ToChar(ActChar)
                End Select
            Next
        Next

        iMax = Len(ROTcode)
        For iCounter = 3 To iMax Step 2
            If iCounter + 1 <= Len(ROTcode) Then
                ' CByte parses the character as a number, so the first character of each swapped
                ' pair must be a digit after rotation; a letter there throws to the caller.
                ActChar = CByte(Mid(ROTcode, iCounter, 1))
                Mid(ROTcode, iCounter, 1) = Mid(ROTcode, iCounter + 1, 1)
                Mid(ROTcode, iCounter + 1, 1) = CStr(ActChar)
            End If
        Next
    End Function


#End Region

#Region "ProgressBar"

    ''' <summary>
    ''' Three uses: showBar with setBar prepares the bar, marquee with stepping as animation speed
    ''' or blocks with stepping as step size, sets Maximum to max, resets it to 0 and shows it.
    ''' showBar alone advances a blocks bar by one step and does nothing for a marquee, and
    ''' PerformStep stops at Maximum. showBar False resets the bar, stops the animation and hides
    ''' it.
    ''' </summary>
    Public Sub ShowProgressBar(ByVal progressBar As ProgressBar, ByVal showBar As Boolean, _
                               Optional ByVal setBar As Boolean = False, _
                               Optional ByVal max As Integer = 100, _
                               Optional ByVal stepping As Integer = 1, _
                               Optional ByVal styleMarquee As Boolean = False)
        Try

            If showBar Then
                If setBar Then
                    ' Bar sichtbar machen
                    If styleMarquee Then
                        progressBar.Style = ProgressBarStyle.Marquee
                        progressBar.MarqueeAnimationSpeed = stepping
                    Else
                        progressBar.Style = ProgressBarStyle.Blocks
                        progressBar.Step = stepping
                    End If
                    progressBar.Maximum = max
                    progressBar.Value = 0
                    progressBar.Visible = True
                Else
                    ' progressbar - aktivieren
                    If progressBar.Style = ProgressBarStyle.Blocks Then progressBar.PerformStep()
                End If
            Else
                ' Balken Unsichtbar
                progressBar.Value = 0
                progressBar.MarqueeAnimationSpeed = 0
                progressBar.Visible = False
            End If

        Catch
        End Try

    End Sub

#End Region

#Region "Image"

    ''' <summary>
    ''' A nonempty bereich shows "bereich =&gt; meldetext" on the event's back color. Otherwise the
    ''' label returns to defColor and shows meldetext, or is emptied and hidden when that text is
    ''' empty; a Nothing label is ignored.
    ''' </summary>
    Public Sub ShowErrorInLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs, _
                               ByRef lblField As Label, ByVal defColor As Color)
        If Not (lblField Is Nothing) Then
            Try
                If e.bereich <> "" Then
                    ' Fehler anzeigen
                    lblField.Text = e.bereich & " => " & e.meldetext
                    lblField.BackColor = e.backColor
                    lblField.Visible = True
                Else
                    lblField.BackColor = defColor
                    If e.meldetext = "" Then
                        lblField.Text = ""
                        lblField.Visible = False
                    Else
                        lblField.Text = e.meldetext
                        lblField.Visible = True
                    End If
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' prüft ob ein Bitmap-Type Transparent ist
    ''' </summary>
    ''' <param name="bmpPic">Bitmap-Type</param>
    ''' <returns>True eingestellt, False nicht eingestellt</returns>
    Public Function ImageCheckTransparent(ByRef bmpPic As Bitmap) As Boolean
        ' Reads the image's property item with id 305 as ASCII text and returns True when it
        ' contains a fixed marker text; an image without that item, or with other text, returns
        ' False.
        ImageCheckTransparent = False
        Try
            Dim strTransparent As String = ""
            For Each myItem As System.Drawing.Imaging.PropertyItem In bmpPic.PropertyItems
                If myItem.Id = 305 Then
                    Try
                        strTransparent = System.Text.Encoding.ASCII.GetString(myItem.Value)
                        Exit For
                    Catch
                    End Try
                End If
            Next
            If strTransparent.Contains("BeckhoffTwinCatVisu") Then
                ImageCheckTransparent = True
                Exit Try
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' hier wird ein Bitmap-Type ggf. auf "Transparent" gesetzt
    ''' </summary>
    ''' <param name="bmpPic">Bitmap-Type</param>
    ''' <returns>True eingestellt, False nicht eingestellt</returns>
    Public Function ImageMakeTransparent(ByRef bmpPic As Bitmap) As Boolean
        ImageMakeTransparent = False
        Try
            If Not (ImageCheckTransparent(bmpPic)) Then
                ' Pixel (0,0) is taken as the background color, and every pixel of exactly that
                ' color becomes transparent in the bitmap passed in.
                bmpPic.MakeTransparent(bmpPic.GetPixel(0, 0))
            End If
        Catch
        End Try
    End Function

#End Region

#Region "Hilfsfunktionen - Vorbereitung"

    ''' <summary>
    ''' misst die Größe eines Textes in der Schrift des Labels
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="lbl">Label mit der Schrift</param>
    ''' <returns>Textgröße</returns>
    Public Function GetTextSize(ByVal text As String, ByVal lbl As Label) As SizeF
        ' Measures the text plus one underscore in the label's font on a Graphics created from the
        ' label; the underscore makes trailing spaces count in the width, which MeasureString
        ' otherwise leaves out. If creating or measuring fails, the size is 20 wide and 10 high.
        Dim textSize As SizeF
        Try
            Using gr As Graphics = lbl.CreateGraphics()
                gr.PageUnit = GraphicsUnit.Display
                textSize = gr.MeasureString(text & "_", lbl.Font)
            End Using
        Catch
            textSize.Height = 10
            textSize.Width = 20
        End Try
        Return textSize
    End Function

    ''' <summary>
    ''' liefert den Text eingerückt und mit Leerzeilen umgeben
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="countSpace">Anzahl Leerzeichen</param>
    ''' <returns>eingerückter Text</returns>
    Public Function getIdentedText(ByVal text As String, Optional ByVal countSpace As Integer = 5) As String
        ' Applies the same 55-character cut as ShowHint to single-line text, then surrounds it
        ' with two CR LF pairs before and after and indents it by countSpace spaces; e.g. "Done"
        ' with 5 gives two blank lines, "     Done", then two line breaks. A Nothing text makes
        ' Contains throw, and the input is returned unchanged.
        Dim retText As String = text
        Try
            If Not (text.Contains(ControlChars.CrLf)) Then
                If text.Length > 55 Then
                    text = text.Substring(0, 52) & "..."
                End If
            End If
            retText = ControlChars.CrLf & ControlChars.CrLf & Space(countSpace) & text & ControlChars.CrLf & ControlChars.CrLf
        Catch
        End Try
        Return retText
    End Function

#End Region

End Module
