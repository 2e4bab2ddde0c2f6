' Colors the rows of a C1 TrueDBGrid from its FetchRowStyle event. Each row gets an identity key
' (lot plus part or bar number, else ID) and a selection key that depends on the display mode. A
' row's back color is cached per identity key and flips between two schema colors whenever the
' selection key differs from the last newly colored row. Settings come from the constructor or are
' batched through the nested clsDisplConfigTool, whose WriteTo applies only changed values and
' then clears the color cache. Colors must be loaded from the schema before SetDisplSelCode runs,
' because it reads Colors.RowAlternate. The shared constructor installs process-wide handlers that
' show and log unhandled exceptions.
Imports System.Threading
Imports System.Windows.Forms

Public Class clsTableRowColor

    ' PARAMETER !!
    Public TBLDISPL_SpecialColumns() As String = {"BarInput", ""}

    ' loadlines:
    Public LoadLines As Integer
    ' normbars:
    Public DefNormbar As Double
    ' colors:
    Public Structure structLineColors
        ''' <summary>
        ''' Back color of grid row 0 when it is marked as a load line or, in a quit mode, has bar
        ''' input; it also turns a rest-length row's text white.
        ''' </summary>
        Public FirstLine As Drawing.Color
        ''' <summary>
        ''' Back color of the other marked rows: rows 1 to LoadLines-1, or any row with bar input in
        ''' endless quit mode.
        ''' </summary>
        Public LoadLines As Drawing.Color
        ''' <summary>
        ''' One of the two alternating group colors; it is also the fixed color of rows keyed
        ''' "#NORMBAR", "#", "#LE" or "#GE".
        ''' </summary>
        Public RowBaseBack As Drawing.Color
        Public [RowBaseFore]
        ''' <summary>
        ''' The other alternating group color; it is also the fixed color of rows keyed "#RESTBAR".
        ''' </summary>
        Public RowToggle As Drawing.Color
        ''' <summary>
        ''' Back color of rows classified "#GT" or "#LT" against the first normbar.
        ''' </summary>
        Public Mark_GTLT As Drawing.Color
        ''' <summary>
        ''' Text color of rows whose raw length matches no normbar, unless the row has the
        ''' first-line back color.
        ''' </summary>
        Public ForeColor_Restlenght As Drawing.Color
        ''' <summary>
        ''' Even-row back color, set on the grid by SetDisplSelCode for the alternating mode.
        ''' </summary>
        Public RowAlternate As Drawing.Color
        ''' <summary>
        ''' BackColor2 of the grid heading while the grid has focus; grid_Leave sets it back to
        ''' white.
        ''' </summary>
        Public GridSelect As Drawing.Color

    End Structure
    ''' <summary>
    ''' Filled by SetGridColorData from colorSchemaData; SetRowColor compares cached colors against
    ''' these values, so a schema change must reload them.
    ''' </summary>
    Public Colors As structLineColors

    ''' <summary>
    ''' When False, getRestbarInfo always returns False. No rest-length text color is then applied,
    ''' and SHOW_RESTBAR puts every row in "#NORMBAR".
    ''' </summary>
    Public withNormbarCheck As Boolean
    ''' <summary>
    ''' Pending settings batch: the caller adds changes with AddTo and then applies them with
    ''' WriteTo on this instance.
    ''' </summary>
    Public configInputData As clsDisplConfigTool
    Public colorSchemaData As clsColorSchema

    ''' <summary>
    ''' Supplies appPath, which the constructors and WriteTo use when loading a color schema.
    ''' </summary>
    Private cBase As ProjNetMain.clsAppData
    ''' <summary>
    ''' Declared WithEvents, so assigning it in a constructor hooks grid_FetchRowStyle, grid_Enter
    ''' and grid_Leave to that grid.
    ''' </summary>
    Private WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Color and selection key of the most recently first-seen row; the toggle in SetRowColor
    ''' compares against it so that adjacent groups alternate.
    ''' </summary>
    Private last As clsRowDisplData
    ''' <summary>
    ''' Cache of assigned colors keyed by row identity ("#lot#number" or "#id"), so a row keeps its
    ''' color when it is fetched again for repainting.
    ''' </summary>
    Private colRowColors As Dictionary(Of String, clsRowDisplData)
    ''' <summary>
    ''' Standard bar lengths. A raw length equal to any entry is not a rest bar; index 0 alone is
    ''' the threshold for the greater-than and less-than modes.
    ''' </summary>
    Private normbars() As Double

    ' selcode
    Private srcSchemaPath As String
    ''' <summary>
    ''' Lower-cased name of the loaded schema, compared case-insensitively by WriteTo.
    ''' </summary>
    Private rowColorSchema As String
    Private rowColorCode As TBLDISPL_SELCODE
    ''' <summary>
    ''' Upper-cased first letter of the last non-empty display code, so WriteTo skips a code such as
    ''' "bar" when 'B' is already set.
    ''' </summary>
    Private rowColorSelCode As Char
    ' quitmode
    Private normbarInpStr As String
    ''' <summary>
    ''' Only QUIT_OFF, QUIT_MAX or QUIT_ENDLESS is ever stored, via SetQuitMode.
    ''' </summary>
    Private rowQuitMode As TBLDISPL_QUITMODE
    ' font
    Private gridFontSize As String


    Private currentDomain
    ''' <summary>
    ''' The process-wide exception handlers are attached once, before the first instance.
    ''' </summary>
    Shared Sub New()
        Try
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf MYExceptionHandler
            ' Application.ThreadException receives UI-thread exceptions, which the instance
            ' constructors route here by setting CatchException mode.
            AddHandler Application.ThreadException, AddressOf MYThreadHandler
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Set by the first letter of the code given to SetDisplSelCode. The order matters:
    ''' FetchRowStyles is switched on for any value greater than 1, that is, for every mode after
    ''' SHOW_ALTERNATING.
    ''' </summary>
    Public Enum TBLDISPL_SELCODE
        SHOW_STANDARD
        SHOW_ALTERNATING
        ''' <summary>
        ''' Groups rows by profile name, falling back to steel name.
        ''' </summary>
        SHOW_PROFIL
        ''' <summary>
        ''' Groups rows by profile name plus color.
        ''' </summary>
        SHOW_FARBE
        ''' <summary>
        ''' Splits rows into "#RESTBAR" and "#NORMBAR" using getRestbarInfo.
        ''' </summary>
        SHOW_RESTBAR
        ''' <summary>
        ''' Groups rows by lot plus bar number, falling back to part number.
        ''' </summary>
        SHOW_BAR
        ''' <summary>
        ''' Groups rows by lot only.
        ''' </summary>
        SHOW_JOB
        ''' <summary>
        ''' Marks rows shorter than normbars(0); other rows get the base color.
        ''' </summary>
        SHOW_LESSTHAN
        ''' <summary>
        ''' Marks rows longer than normbars(0); other rows get the base color.
        ''' </summary>
        SHOW_GREATERTHAN
        SHOW_CODEMAX
    End Enum
    ''' <summary>
    ''' Values index TBLDISPL_SpecialColumns, so BARINPUT (0) names the "BarInput" column.
    ''' </summary>
    Public Enum TBLDISPL_SPECIALCOLUMNIDS
        BARINPUT
    End Enum
    Public Enum TBLDISPL_QUITMODE
        ''' <summary>
        ''' Hides the BarInput column; the first LoadLines rows are marked whether or not they have
        ''' input.
        ''' </summary>
        QUIT_OFF
        ''' <summary>
        ''' Among the first LoadLines rows, only rows whose BarInput cell is non-empty are marked.
        ''' </summary>
        QUIT_MAX
        ''' <summary>
        ''' Every row with a non-empty BarInput cell is marked, whatever LoadLines is.
        ''' </summary>
        QUIT_ENDLESS
        END_QUITMODE_ENUM
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so the zero-valued placeholder slot in clsDisplConfigTool matches no
    ''' case in WriteTo and is skipped.
    ''' </summary>
    Public Enum TBLDISPL_CONFIGDATAINPUT
        DISPLSELCODE = 1
        LOADLINES
        NORMBARS
        FARBSCHEMA
        GRIDFONTSIZE
        QUITFUNC
    End Enum
    ''' <summary>
    ''' One pending change: chgData holds a string for code, normbars, schema and font size, and a
    ''' number for load lines and quit mode.
    ''' </summary>
    Public Structure structDisplConfigDataInput
        Dim chgDataSel As TBLDISPL_CONFIGDATAINPUT
        Dim chgData As Object
    End Structure

    ' OK/
    Public Sub New(ByRef selGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)

        ' SetUnhandledExceptionMode throws once a window has been created, so its failure is
        ' ignored here; when it succeeds, UI-thread exceptions reach MYThreadHandler.
        Try
            Call Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        Catch ex As Exception

        End Try

        'arbeitsplatzergebnisse analysieren/init datenbasis
        If cBase Is Nothing Then cBase = New ProjNetMain.clsAppData

        grid = selGrid

        rowColorCode = TBLDISPL_SELCODE.SHOW_STANDARD
        rowQuitMode = TBLDISPL_QUITMODE.QUIT_OFF
        rowColorSchema = ""
        LoadLines = 0
        ' Default standard length, also used by SetNormbarArray whenever the input yields zero.
        DefNormbar = 6000

        colorSchemaData = New clsColorSchema(cBase.appPath, "", "Base")
        gridFontSize = ""
        ' First call, so the schema is applied to the grid together with gridFontSize, which is
        ' still empty at this point.
        Call SetGridColorData(True)


        srcSchemaPath = ""

        last = New clsRowDisplData
        colRowColors = New Dictionary(Of String, clsRowDisplData)
        withNormbarCheck = True
        ' Standard Normbar auf 6m setzen, 
        ReDim normbars(0)
        normbars(0) = DefNormbar

        configInputData = New clsDisplConfigTool

        ' Standard mode with no load lines needs no per-row styling, so FetchRowStyle stays off
        ' until SetDisplSelCode or WriteTo turns it on.
        grid.FetchRowStyles = False
    End Sub
    ' OK/
    Public Sub New(ByRef selGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid,
                   ByVal selDisplSelCode As String,
                   Optional ByVal countLoadLines As Integer = 0,
                   Optional ByVal defaultNormbar As String = "6000",
                   Optional ByVal farbschema As String = "",
                   Optional ByVal normbarCheck As Boolean = True,
                   Optional ByVal quitMode As Integer = 0,
                   Optional ByVal schemaSrc As String = "",
                   Optional ByVal fontSize As String = "")

        Try
            Call Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        Catch ex As Exception

        End Try


        'arbeitsplatzergebnisse analysieren/init datenbasis
        If cBase Is Nothing Then cBase = New ProjNetMain.clsAppData

        grid = selGrid

        ' Must be set before SetDisplSelCode, which decides FetchRowStyles from LoadLines.
        LoadLines = countLoadLines
        rowColorSchema = ""
        rowColorSelCode = Nothing

        ' get colorSchema
        srcSchemaPath = schemaSrc
        colorSchemaData = New clsColorSchema(cBase.appPath, srcSchemaPath, farbschema.Trim)
        gridFontSize = fontSize
        ' Loads Colors before SetDisplSelCode below copies Colors.RowAlternate to the grid's even
        ' rows.
        Call SetGridColorData(True)

        ' get displaySelCode
        Call SetDisplSelCode(selDisplSelCode)
        ' get quitMode
        Call SetQuitMode(quitMode)
        ' get normbars
        Call SetNormbarArray(defaultNormbar)
        ' get normbarCheck
        withNormbarCheck = normbarCheck

        last = New clsRowDisplData
        colRowColors = New Dictionary(Of String, clsRowDisplData)

        configInputData = New clsDisplConfigTool

    End Sub
    ' OK/
    Public Sub SetGridFontSize(ByVal fontSize As String)
        Try
            ' Stored before the grid is touched, so WriteTo's later comparison sees the requested
            ' size even if applying it fails.
            gridFontSize = fontSize
            If grid IsNot Nothing Then
                Call Grid_SetDiplayFont(grid, fontSize, False, 0, 0, 0)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ' OK/
    Public Sub SetDisplSelCode(ByVal codeInp As String)

        ' evaluate displ code 

        If codeInp.Length > 0 Then
            ' Only the first character counts, case-insensitively; for example "bar" gives
            ' SHOW_BAR and an unknown letter such as "x" gives SHOW_STANDARD.
            Select Case codeInp(0).ToString.ToUpper
                Case "A"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_ALTERNATING
                Case "P"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_PROFIL
                Case "F", "C"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_FARBE
                Case "R"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_RESTBAR

                Case "B", "S"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_BAR
                Case "J"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_JOB

                Case "L", "K"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_LESSTHAN
                Case "G"
                    rowColorCode = TBLDISPL_SELCODE.SHOW_GREATERTHAN

                Case Else
                    rowColorCode = TBLDISPL_SELCODE.SHOW_STANDARD
            End Select
        Else
            ' An empty code selects standard mode but leaves rowColorSelCode unchanged.
            rowColorCode = TBLDISPL_SELCODE.SHOW_STANDARD
        End If

        If codeInp.Length > 0 Then
            rowColorSelCode = Char.ToUpper(codeInp(0))
        End If

        Try
            ' Built-in alternating row styles are used only in SHOW_ALTERNATING; every other mode
            ' colors rows through FetchRowStyle.
            grid.Splits(0).AlternatingRowStyle = rowColorCode = TBLDISPL_SELCODE.SHOW_ALTERNATING
            grid.EvenRowStyle.BackColor = Colors.RowAlternate
            ' For example, SHOW_ALTERNATING (1) with LoadLines 0 gives False, so the grid's own
            ' even-row style does the work; SHOW_BAR (5) gives True.
            grid.FetchRowStyles = rowColorCode > 1 Or LoadLines > 0
        Catch ex As Exception

        End Try

    End Sub
    ' ok/
    Public Function GetDisplSelCode() As TBLDISPL_SELCODE
        Return rowColorCode
    End Function

    ' neu als ok/
    Public Sub SetQuitMode(ByVal modeInp As Integer)

        ' Any value other than 1 or 2, such as 3 (END_QUITMODE_ENUM), leaves quit mode off.
        rowQuitMode = TBLDISPL_QUITMODE.QUIT_OFF
        Try  ' set quitmode

            Select Case modeInp
                Case 1, 2
                    rowQuitMode = modeInp
                Case Else
            End Select
            Try
                ' The BarInput column is shown only in a quit mode; the inner Try lets a grid
                ' without that column keep the mode anyway.
                With grid.Splits(0).DisplayColumns.Item(TBLDISPL_SpecialColumns(TBLDISPL_SPECIALCOLUMNIDS.BARINPUT))
                    .Visible = (rowQuitMode <> TBLDISPL_QUITMODE.QUIT_OFF)
                End With
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try


    End Sub
    ' OK/
    Public Sub SetNormbarArray(ByVal normbarstr As String)
        Try
            ' The raw string is kept so that WriteTo can detect an unchanged normbar setting by
            ' plain string comparison.
            normbarInpStr = normbarstr

            ' Val reads only the leading number, so "abc" yields 0 and falls back to 6000 on the
            ' next line.
            DefNormbar = Val(normbarstr)
            If DefNormbar = 0 Then DefNormbar = 6000

            ' Starts again from a single element; the list is rebuilt from the input on every
            ' call.
            ReDim normbars(0)
            If normbarstr.Length = 0 Then
                normbars(0) = DefNormbar
            Else
                Try
                    Dim vals() As String
                    vals = normbarstr.Split(SPLIT_CHARS)

                    If vals.Length = 1 Then
                        ' A single non-numeric token is reduced to its leading number, for example
                        ' "6000mm" becomes "6000"; if that number is 0, DefNormbar is used.
                        If Not IsNumeric(normbarstr) Then
                            vals(0) = Val(normbarstr)
                            If vals(0).Length = 0 OrElse Val(vals(0)) = 0 Then
                                normbars(0) = DefNormbar
                            End If
                        End If
                    End If
                    If vals.GetUpperBound(0) >= 0 Then
                        Dim intNorm As Integer = 0

                        ' Each token that converts to a positive number is appended in order; the
                        ' first goes into index 0 without a resize. Tokens that fail CDbl are
                        ' skipped by the inner Catch. For example, the tokens "6000", "x" and
                        ' "7000" give {6000, 7000}.
                        For i As Integer = 0 To vals.GetUpperBound(0)
                            Try
                                If CDbl(vals(i)) > 0 Then
                                    If intNorm > 0 Then
                                        ReDim Preserve normbars(intNorm)
                                    End If
                                    normbars(intNorm) = CDbl(vals(i))
                                    intNorm += 1
                                End If
                            Catch ex1 As Exception

                            End Try

                        Next
                        ' If no token was positive, index 0 still holds 0 and receives DefNormbar
                        ' instead.
                        If normbars.GetUpperBound(0) <= 1 AndAlso normbars(0) <= 0 Then
                            normbars(0) = DefNormbar
                        End If
                    Else
                        normbars(0) = DefNormbar
                    End If

                Catch ex As Exception
                    normbars(0) = DefNormbar
                End Try

            End If


        Catch ex As Exception

        End Try

    End Sub
    ' OK/
    Public Sub SetGridColorData(Optional ByVal firstCall As Boolean = False)
        Try
            With colorSchemaData

                ' Each color is read from the schema by its id; the other arguments are the same
                ' for every color.
                Colors.FirstLine = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.FIRSTLINIECOLOR, False, 0.0F, Nothing)
                Colors.LoadLines = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.LOADLINESCOLOR, False, 0.0F, Nothing)
                Colors.RowBaseBack = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEBACKCOLOR, False, 0.0F, Nothing)
                Colors.RowBaseFore = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWBASEFORECOLOR, False, 0.0F, Nothing)
                Colors.RowToggle = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ROWTOGGLECOLOR, False, 0.0F, Nothing)
                Colors.Mark_GTLT = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.MARKGTLTCOLOR, False, 0.0F, Nothing)
                Colors.ForeColor_Restlenght = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.RESTLENGHTFORECOLOR, False, 0.0F, Nothing)
                Colors.RowAlternate = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR, False, 0.0F, Nothing)
                Colors.GridSelect = .getDataFromSchema(clsColorSchema.SCHEMADATA_ID.GRIDSELECTCOLOR, False, 0.0F, Nothing)

                ' Stored lower-cased so that WriteTo can compare schema names case-insensitively.
                rowColorSchema = colorSchemaData.Name.ToLower

                If grid IsNot Nothing Then
                    ' Only the first call passes the font size; later schema refreshes pass an
                    ' empty one.
                    If firstCall Then
                        Grid_SetToColorSchema(grid, colorSchemaData, True, "", 0, False, gridFontSize, 0)
                    Else
                        Grid_SetToColorSchema(grid, colorSchemaData, False, "", 0, False, "", 0)
                    End If
                End If
            End With

        Catch ex As Exception

        End Try
    End Sub
    ' OK/
    Public Function GetRowColorSchema() As String
        Return rowColorSchema
    End Function

    ' ok/
    Public Sub ResetRowColors()  ' clear all colored lines
        ' delete rowcolorselconfig & rowcolorselitem
        last = New clsRowDisplData
        Try
            ' selectionkey for each LosTeil in LosDresserMap

            Dim key As String
            Dim selKey As String
            Dim keepold As New clsRowDisplData
            If rowColorCode = TBLDISPL_SELCODE.SHOW_ALTERNATING OrElse Not rowColorCode = TBLDISPL_SELCODE.SHOW_GREATERTHAN OrElse Not rowColorCode = TBLDISPL_SELCODE.SHOW_LESSTHAN Then
                ' Clearing the cache, with last already reset above, makes every row be classified
                ' and colored from scratch on the next paint, so the toggle starts over.
                colRowColors.Clear()
                Exit Sub
            End If

            ' key for this row
            Try
                Try
                    key = grid.Columns("TeileNr").CellText(0).ToString
                    key = formatRowKey(grid.Columns("LosName").CellText(0).ToString, grid.Columns("TeileNr").CellText(0).ToString)
                Catch ex As Exception
                    key = formatRowKey(grid.Columns("LosName").CellText(0).ToString, grid.Columns("StabNr").CellText(0).ToString)
                End Try
            Catch ex1 As Exception
                key = "#" & grid.Columns("ID").CellText(0).ToString
            End Try

            ' selkey for this row & rowquitmode
            selKey = getRowSelectKey(rowColorCode, grid)

            ' eval key:=inf in collection
            Try
                keepold = colRowColors.Item(key)
                last.rowColor = keepold.rowColor
                last.selKey = keepold.selKey

                colRowColors.Clear()
                colRowColors.Add(key, keepold)
            Catch ex As Exception
                colRowColors.Clear()
            End Try

        Catch ex As Exception

        End Try
    End Sub

    ' NEU ok
    Public Sub ResetRowColor(ByVal LosName As String, ByVal Nummer As Long)  ' clear line with
        ' delete rowcolorselconfig & rowcolorselitem
        Dim key As String = formatRowKey(LosName, Nummer.ToString)

        Try
            ' Removing a key that is not cached simply does nothing; the key format matches
            ' SetRowColor's, so ("L1", 12) removes "#L1#12" and the row is recolored on its next
            ' fetch.
            colRowColors.Remove(key)
        Catch ex As Exception

        End Try

    End Sub
    ' NEU ok
    Private Function SetRowColor(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByRef e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) As Boolean


        Try
            Dim key As String
            Dim selKey As String
            Dim quitbarinput As String = ""
            Dim restbar As Boolean
            Dim withBarInput As Boolean = False
            Dim newrowcolor As New clsRowDisplData


            ' Every mode except the alternating one colors rows by group and uses the cache.
            If rowColorCode <> TBLDISPL_SELCODE.SHOW_ALTERNATING Then

                ' key for this row
                Try
                    Try
                        ' This first read only tests for a TeileNr column; if it is missing, the
                        ' key uses StabNr, and if LosName is missing too, the ID. For example, lot
                        ' "A7" with part 15 gives "#A7#15".
                        key = grid.Columns("TeileNr").CellText(e.Row).ToString
                        key = formatRowKey(grid.Columns("LosName").CellText(e.Row).ToString, grid.Columns("TeileNr").CellText(e.Row).ToString)
                    Catch ex As Exception
                        key = formatRowKey(grid.Columns("LosName").CellText(e.Row).ToString, grid.Columns("StabNr").CellText(e.Row).ToString)
                    End Try
                Catch ex1 As Exception
                    key = "#" & grid.Columns("ID").CellText(e.Row).ToString
                End Try

                ' selkey for this row & rowquitmode
                selKey = getRowSelectKey(rowColorCode, grid, e.Row)

                ' norbar info for this row
                restbar = getRestbarInfo(e.Row)

                ' quits on barinput ?
                Try
                    ' Bar input is read only in a quit mode; withBarInput becomes True only if the
                    ' BarInput cell could be read.
                    If rowQuitMode <> TBLDISPL_QUITMODE.QUIT_OFF Then
                        quitbarinput = grid.Columns(TBLDISPL_SpecialColumns(TBLDISPL_SPECIALCOLUMNIDS.BARINPUT)).CellText(e.Row).ToString.Trim
                        withBarInput = True
                    End If
                Catch ex As Exception

                End Try

                ' eval key:=inf in collection
                Try
                    ' Dictionary.Item throws for a key it does not hold, so rows seen for the
                    ' first time go to the Catch branch below.
                    newrowcolor = colRowColors.Item(key)

                    ' check if selkey is the same
                    If newrowcolor.selKey <> selKey Then
                        colRowColors.Remove(key)
                        ' Fixed classes get fixed colors; all other keys are group keys and flip
                        ' between RowBaseBack and RowToggle relative to last.
                        Select Case selKey
                            Case "#NORMBAR"
                                newrowcolor.rowColor = Colors.RowBaseBack
                            Case "#RESTBAR"
                                newrowcolor.rowColor = Colors.RowToggle
                            Case "#GT", "#LT"
                                newrowcolor.rowColor = Colors.Mark_GTLT
                            Case "#", "#LE", "#GE"
                                newrowcolor.rowColor = Colors.RowBaseBack
                            Case Else      ' sonst alle anderen (evtl. abweichende)
                                If last.rowColor = Colors.RowBaseBack Then
                                    newrowcolor.rowColor = Colors.RowToggle
                                Else
                                    newrowcolor.rowColor = Colors.RowBaseBack
                                End If
                        End Select
                        newrowcolor.selKey = selKey
                        colRowColors.Add(key, newrowcolor)
                    End If

                    e.CellStyle.BackColor = newrowcolor.rowColor
                    ' BackColor2 is set to the same color as BackColor.
                    e.CellStyle.BackColor2 = e.CellStyle.BackColor

                Catch ex As Exception
                    ' evtl. dieselbe auszeichnen farbe aber wechseln
                    Try
                        ' A first-seen row in the same group as the previous first-seen row
                        ' inherits that row's color. With lot keys "#A", "#A", "#B" and last
                        ' transparent, the rows get RowBaseBack, RowBaseBack and RowToggle, so the
                        ' order in which rows are first fetched decides the toggle.
                        If last.selKey = selKey Then
                            last.rowIndex = e.Row  ' switch index
                            newrowcolor.selKey = selKey
                            newrowcolor.rowColor = last.rowColor
                            colRowColors.Add(key, newrowcolor)
                        Else
                            Select Case selKey
                                Case "#NORMBAR"
                                    newrowcolor.rowColor = Colors.RowBaseBack
                                Case "#RESTBAR"
                                    newrowcolor.rowColor = Colors.RowToggle
                                Case "#GT", "#LT"
                                    newrowcolor.rowColor = Colors.Mark_GTLT
                                Case "#", "#LE", "#GE"
                                    newrowcolor.rowColor = Colors.RowBaseBack
                                Case Else      ' sonst alle anderen (evtl. abweichende)
                                    If last.rowColor = Colors.RowBaseBack Then
                                        newrowcolor.rowColor = Colors.RowToggle
                                    Else
                                        newrowcolor.rowColor = Colors.RowBaseBack
                                    End If
                            End Select
                            ' Only newly colored rows move last forward; cached rows never do.
                            last.rowColor = newrowcolor.rowColor
                            last.selKey = selKey
                            last.rowIndex = e.Row
                            newrowcolor.selKey = selKey
                            colRowColors.Add(key, newrowcolor)
                        End If
                        e.CellStyle.BackColor = newrowcolor.rowColor
                        e.CellStyle.BackColor2 = e.CellStyle.BackColor

                    Catch ex1 As Exception

                    End Try
                End Try


            Else
                ' no cheat-row --> equals #ALT
                restbar = getRestbarInfo(e.Row)
                ' Alternating mode uses no cache; "#ALT" is a neutral key, so the rest-length text
                ' color below still applies.
                selKey = "#ALT"

            End If


            ' set rowcolor by mode
            Select Case rowQuitMode
                Case TBLDISPL_QUITMODE.QUIT_MAX
                    ' Example: with LoadLines 3, only rows 0 to 2 that have bar input are marked,
                    ' row 0 with FirstLine and the others with LoadLines.
                    If LoadLines > 0 Then
                        ' mark certain last rows
                        If e.Row < LoadLines Then
                            If withBarInput AndAlso quitbarinput.Length > 0 Then
                                If e.Row = 0 Then
                                    e.CellStyle.BackColor = Colors.FirstLine
                                Else
                                    e.CellStyle.BackColor = Colors.LoadLines
                                End If
                            End If
                        End If
                    End If
                Case TBLDISPL_QUITMODE.QUIT_ENDLESS
                    ' Ignores LoadLines: any row with bar input is marked.
                    If withBarInput AndAlso quitbarinput.Length > 0 Then
                        If e.Row = 0 Then
                            e.CellStyle.BackColor = Colors.FirstLine
                        Else
                            e.CellStyle.BackColor = Colors.LoadLines
                        End If
                    End If
                Case Else
                    ' With quit mode off, the first LoadLines rows are marked whether or not they
                    ' have input, overriding the group back color set above.
                    If LoadLines > 0 Then
                        ' mark certain last rows
                        If e.Row < LoadLines Then
                            If e.Row = 0 Then
                                e.CellStyle.BackColor = Colors.FirstLine
                            Else
                                e.CellStyle.BackColor = Colors.LoadLines
                            End If
                        End If
                    End If
            End Select


            ' set rowcolor restbar
            If Not selKey = "#RESTBAR" And Not selKey = "#NORMBAR" Then
                ' Skipped for "#RESTBAR" and "#NORMBAR" rows, whose back color already shows the
                ' length class.
                If restbar Then
                    ' On the first-line back color, rest-length text is white instead of
                    ' ForeColor_Restlenght.
                    If e.CellStyle.BackColor = Colors.FirstLine Then
                        e.CellStyle.ForeColor = Drawing.Color.White
                    Else
                        e.CellStyle.ForeColor = Colors.ForeColor_Restlenght
                    End If
                Else
                    e.CellStyle.ForeColor = Drawing.Color.Black
                End If

            End If


            ' grid_FetchRowStyle ignores this result; False only means styling stopped part way.
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ' OK / neu
    Private Function formatRowKey(ByVal losName As String, ByVal identNr As String) As String
        Try
            ' For example, ("A7", "15") gives "#A7#15", the same shape ResetRowColor builds.
            Return "#" & losName & "#" & identNr
        Catch ex As Exception
            Return "#9999#9999"
        End Try

    End Function

    ' OK / neu
    Private Function getRestbarInfo(ByVal row As Integer) As Boolean
        ' True means the row's Rohlaenge equals none of the normbars; Doubles are compared
        ' exactly, so 6000 matches and 6000.5 does not.
        If withNormbarCheck Then
            ' Starts as True, so a missing or non-numeric Rohlaenge cell counts as a rest bar when
            ' the check is on.
            getRestbarInfo = True
            Try
                For nb As Integer = 0 To normbars.GetUpperBound(0)
                    If CDbl(grid.Columns("Rohlaenge").CellText(row).ToString) = normbars(nb) Then
                        getRestbarInfo = False
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

        Else
            ' With the check off, every row counts as a standard bar.
            getRestbarInfo = False
        End If
    End Function
    ' OK / NEU
    Private Function getRowSelectKey(ByVal rcc As TBLDISPL_SELCODE, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional ByVal row As Integer = 0) As String
        Try

            Select Case rcc

                ' Gives "#lot#bar", falling back to the part number; unlike the row key, StabNr is
                ' tried before TeileNr here.
                Case TBLDISPL_SELCODE.SHOW_BAR
                    getRowSelectKey = "#" & grid.Columns("LosName").CellText(row).ToString

                    Try
                        getRowSelectKey = getRowSelectKey & "#" & grid.Columns("StabNr").CellText(row).ToString
                    Catch ex As Exception
                        getRowSelectKey = getRowSelectKey & "#" & grid.Columns("TeileNr").CellText(row).ToString
                    End Try

                ' Gives "#lot", so all rows of one lot share a color.
                Case TBLDISPL_SELCODE.SHOW_JOB
                    getRowSelectKey = "#" & grid.Columns("LosName").CellText(row).ToString

                ' Tries ProfilName, then StahlName; if both are missing, "#" puts the row in the
                ' fixed base class.
                Case TBLDISPL_SELCODE.SHOW_PROFIL

                    Try
                        getRowSelectKey = "#" & grid.Columns("ProfilName").CellText(row).ToString
                    Catch ex As Exception
                        Try
                            getRowSelectKey = "#" & grid.Columns("StahlName").CellText(row).ToString
                        Catch ex1 As Exception
                            getRowSelectKey = "#"
                        End Try
                    End Try

                ' Gives "#profile#color"; a missing Farbe column leaves "#profile", and a missing
                ' profile gives "#".
                Case TBLDISPL_SELCODE.SHOW_FARBE
                    Try
                        getRowSelectKey = "#" & grid.Columns("ProfilName").CellText(row).ToString
                        Try
                            getRowSelectKey = getRowSelectKey & "#" & grid.Columns("Farbe").CellText(row).ToString
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        getRowSelectKey = "#"
                    End Try

                Case TBLDISPL_SELCODE.SHOW_RESTBAR
                    If getRestbarInfo(row) Then
                        getRowSelectKey = "#RESTBAR"
                    Else
                        getRowSelectKey = "#NORMBAR"
                    End If
                ' With normbars(0) = 6000, a length of 6500 gives "#GT" (marked) and 6000 gives
                ' "#LE" (base color). The length comes from Rohlaenge, then TeileLaenge, then
                ' Teilelaenge.
                Case TBLDISPL_SELCODE.SHOW_GREATERTHAN
                    getRowSelectKey = "#GT"
                    Try
                        If CDbl(grid.Columns("Rohlaenge").CellText(row).ToString) <= normbars(0) Then
                            getRowSelectKey = "#LE"
                        End If
                    Catch ex As Exception
                        Try
                            If CDbl(grid.Columns("TeileLaenge").CellText(row).ToString) <= normbars(0) Then
                                getRowSelectKey = "#LE"
                            End If
                        Catch ex1 As Exception
                            ' If this last fallback throws, the outer Catch returns "#".
                            If CDbl(grid.Columns("Teilelaenge").CellText(row).ToString) <= normbars(0) Then
                                getRowSelectKey = "#LE"
                            End If
                        End Try
                    End Try


                ' The mirror of the greater-than case: with normbars(0) = 6000, 5500 gives "#LT"
                ' and 6000 gives "#GE".
                Case TBLDISPL_SELCODE.SHOW_LESSTHAN
                    getRowSelectKey = "#LT"
                    Try
                        If CDbl(grid.Columns("Rohlaenge").CellText(row).ToString) >= normbars(0) Then
                            getRowSelectKey = "#GE"
                        End If
                    Catch ex As Exception
                        Try
                            If CDbl(grid.Columns("TeileLaenge").CellText(row).ToString) >= normbars(0) Then
                                getRowSelectKey = "#GE"
                            End If
                        Catch ex1 As Exception
                            If CDbl(grid.Columns("Teilelaenge").CellText(row).ToString) >= normbars(0) Then
                                getRowSelectKey = "#GE"
                            End If
                        End Try
                    End Try

                ' Standard and alternating modes fall here, so every row gets the same key "#" and
                ' the fixed base color.
                Case Else
                    getRowSelectKey = "#"


            End Select

        Catch ex As Exception
            getRowSelectKey = "#"
        End Try


    End Function

    ' neu / ok
    Private Sub grid_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid.FetchRowStyle

        Try
            ' This fires only while FetchRowStyles is True, which SetDisplSelCode and WriteTo turn
            ' on for group modes or load lines.
            Call SetRowColor(grid, e)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub grid_Enter(sender As Object, e As EventArgs) Handles grid.Enter
        Try
            ' Highlights the heading of the grid that has focus.
            grid.HeadingStyle.BackColor2 = Colors.GridSelect

        Catch ex As Exception

        End Try

    End Sub
    Private Sub grid_Leave(sender As Object, e As EventArgs) Handles grid.Leave
        Try
            grid.HeadingStyle.BackColor2 = Drawing.Color.White

        Catch ex As Exception

        End Try

    End Sub

    Private Function ChangedDisplSelCode(ByVal codeInp As String) As Boolean
        If codeInp.Length > 0 Then
            ' Compares only first letters, so "job" after "J" is not a change, while "C" after "F"
            ' is a change even though both select SHOW_FARBE.
            Return Not Char.ToUpper(codeInp(0)) = rowColorSelCode
        Else
            ' An empty code never counts as changed, so WriteTo never applies it.
            Return False
        End If
    End Function

    ' NEU / ok
    Public Class clsDisplConfigTool

        ''' <summary>
        ''' Starts with one zero-valued placeholder whose chgDataSel matches no case in WriteTo, so
        ''' it is skipped.
        ''' </summary>
        Private dC() As structDisplConfigDataInput
        Public Sub New()
            ReDim dC(0)
        End Sub

        Public Sub New(ByVal chgCode As TBLDISPL_CONFIGDATAINPUT, ByVal data As Object)
            Try
                ReDim dC(0)
                dC(0).chgData = data
                dC(0).chgDataSel = chgCode
            Catch ex As Exception

            End Try
        End Sub

        Public Sub AddTo(ByVal chgCode As TBLDISPL_CONFIGDATAINPUT, ByVal data As Object)
            Try
                ' The upper bound is raised to the old length, which adds exactly one slot; for
                ' example, length 1 becomes 2 and the new change goes into index 1.
                ReDim Preserve dC(dC.Count)
                dC(dC.Count - 1).chgData = data
                dC(dC.Count - 1).chgDataSel = chgCode
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Applies the queued changes in the order they were added, each only if it differs from
        ''' the current value; any applied change clears the row-color cache.
        ''' </summary>
        Public Function WriteTo(ByVal objClsTableRowColor As clsTableRowColor) As Boolean
            Dim wasChanged As Boolean = False
            Try
                With objClsTableRowColor
                    For i As Integer = 0 To dC.GetUpperBound(0)

                        Select Case dC(i).chgDataSel

                            Case TBLDISPL_CONFIGDATAINPUT.DISPLSELCODE
                                If objClsTableRowColor.ChangedDisplSelCode(dC(i).chgData) Then
                                    objClsTableRowColor.SetDisplSelCode(dC(i).chgData)
                                    wasChanged = True
                                End If

                            Case TBLDISPL_CONFIGDATAINPUT.LOADLINES
                                ' After a change, FetchRowStyles is recomputed with the same rule
                                ' SetDisplSelCode uses.
                                If Not objClsTableRowColor.LoadLines = CInt(dC(i).chgData) Then
                                    objClsTableRowColor.LoadLines = dC(i).chgData
                                    .grid.FetchRowStyles = .rowColorCode > 1 Or .LoadLines > 0
                                    wasChanged = True
                                End If

                            Case TBLDISPL_CONFIGDATAINPUT.NORMBARS
                                ' Compares the raw text last passed to SetNormbarArray, so "6000 "
                                ' after "6000" counts as a change.
                                If Not objClsTableRowColor.normbarInpStr = CStr(dC(i).chgData) Then
                                    objClsTableRowColor.SetNormbarArray(dC(i).chgData)
                                    wasChanged = True
                                End If

                            Case TBLDISPL_CONFIGDATAINPUT.FARBSCHEMA
                                ' Schema names are compared case-insensitively; a new name loads
                                ' that schema, applies it to the grid and reloads Colors.
                                If Not .rowColorSchema = CStr(dC(i).chgData).ToLower Then
                                    .colorSchemaData = New clsColorSchema(.cBase.appPath, .srcSchemaPath, dC(i).chgData)
                                    Grid_SetToColorSchema(.grid, .colorSchemaData, False, "", 0, False, "", 0)
                                    .SetGridColorData()
                                    wasChanged = True
                                End If

                            Case TBLDISPL_CONFIGDATAINPUT.GRIDFONTSIZE
                                If Not .gridFontSize = CStr(dC(i).chgData) Then
                                    objClsTableRowColor.SetGridFontSize(dC(i).chgData)
                                    wasChanged = True
                                End If

                            Case TBLDISPL_CONFIGDATAINPUT.QUITFUNC
                                ' The stored mode is compared as a number, so a request for 3
                                ' differs from QUIT_OFF (0) and is reapplied, though SetQuitMode
                                ' maps it back to QUIT_OFF.
                                If Not objClsTableRowColor.rowQuitMode = CInt(dC(i).chgData) Then
                                    objClsTableRowColor.SetQuitMode(dC(i).chgData)
                                    wasChanged = True
                                End If

                        End Select

                    Next

                    ' Cached colors may no longer fit the new settings, so all rows are colored
                    ' again on the next paint.
                    If wasChanged Then
                        objClsTableRowColor.ResetRowColors()
                    End If

                End With
            Catch ex As Exception

            Finally
                WriteTo = wasChanged
                ' Runs even after a failure, so a batch is applied only once and the tool is ready
                ' for the next set of changes.
                ReDim dC(0)
            End Try

        End Function

    End Class

    ' NEU / ok
    Private Class clsRowDisplData

        Public rowColor As Drawing.Color
        Public selKey As String
        Public rowIndex As Integer

        Public Sub New()
            ' Transparent never equals RowBaseBack, so the first group starts with RowBaseBack.
            rowColor = Drawing.Color.Transparent
            selKey = ""
            rowIndex = 0
        End Sub

    End Class

    Private Shared Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim errorMsg As String = "MyException:" & ControlChars.NewLine
        Dim ex As Exception
        Try
            ' The message collects source, message and stack trace, then those of the inner
            ' exception; failures anywhere are swallowed by the outer Catch.
            ex = CType(e.ExceptionObject, Exception)
            errorMsg = errorMsg & ex.Source & ControlChars.NewLine
            errorMsg = errorMsg & ex.Message & ControlChars.NewLine
            errorMsg = errorMsg & ex.StackTrace
            ex = ex.InnerException
            Try
                errorMsg = errorMsg & ControlChars.NewLine & "InnerException" & ControlChars.NewLine
                errorMsg = errorMsg & ex.Source & ControlChars.NewLine
                errorMsg = errorMsg & ex.Message & ControlChars.NewLine
                errorMsg = errorMsg & ex.StackTrace

            Catch ex1 As Exception

            End Try

            ' The message box shows the full text; only the event-log copy is cut below.
            MsgBox(errorMsg, MsgBoxStyle.SystemModal)
            ' The log copy is trimmed to 30000 characters plus "...".
            If errorMsg.Length > 30000 Then
                errorMsg = errorMsg.Substring(0, 30000) & "..."
            End If
            ' The event source is named after the application title and created in the Application
            ' log if it is missing.
            If Not EventLog.SourceExists(My.Application.Info.Title) Then
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            EventLog.WriteEntry(My.Application.Info.Title, errorMsg, EventLogEntryType.Error, 0, 0)
        Catch ex2 As Exception

        End Try

    End Sub
    Private Shared Sub MYThreadHandler(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Dim errorMsg As String = "MyThreadException:" & ControlChars.NewLine
        Dim ex As Exception
        Try
            ' Same reporting as MYExceptionHandler, for exceptions raised on the UI thread.
            ex = e.Exception
            errorMsg = errorMsg & ex.Source & ControlChars.NewLine
            errorMsg = errorMsg & ex.Message & ControlChars.NewLine
            errorMsg = errorMsg & ex.StackTrace

            ex = ex.InnerException
            Try
                errorMsg = errorMsg & ControlChars.NewLine & "InnerException" & ControlChars.NewLine
                errorMsg = errorMsg & ex.Source & ControlChars.NewLine
                errorMsg = errorMsg & ex.Message & ControlChars.NewLine
                errorMsg = errorMsg & ex.StackTrace

            Catch ex1 As Exception

            End Try


            ' The message box shows the full text before the log copy is trimmed to 30000
            ' characters.
            MsgBox(errorMsg, MsgBoxStyle.SystemModal)
            If errorMsg.Length > 30000 Then
                errorMsg = errorMsg.Substring(0, 30000) & "..."
            End If
            If Not EventLog.SourceExists(My.Application.Info.Title) Then
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            EventLog.WriteEntry(My.Application.Info.Title, errorMsg, EventLogEntryType.Error, 0, 0)

        Catch ex2 As Exception

        End Try

    End Sub

End Class
