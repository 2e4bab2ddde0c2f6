' Reads a PLC project-info XML file, collects the symbols, program properties and data-type
' declarations that carry a chosen DATATYPE property, and renders them as nested XML element text
' in StringBuilders that the caller reads afterwards. loadTpy drives one run: addSymbols fills
' colSym and colRoot, getProgProps attaches program-level properties, and a loop over the symbols
' writes global symbols into sBG and program members into sB. Decorated types are expanded through
' insDecoVar and insSubVars, which call each other to follow the type tree. getTypeVal supplies
' element values and VARTYPE attributes, using default overrides that addOverwrite stores, and for
' the MSG property insMsg numbers each message and collects structured-text code in sBM, which
' loadTpy writes out as an import file at the end. The collections, builders and the name path in
' cName are shared state that loadTpy resets at its start, so the other members only give
' meaningful results while a load is running.
Imports System.Text
Imports System.Xml

''' <summary>
''' Instances can be reused for several loads, because loadTpy recreates every collection and
''' builder. The exception is dom, which is created once with the instance and set to Nothing by
''' Close, so a load after Close cannot parse and returns 1.
''' </summary>
Friend Class clsTpy
    ''' <summary>
    ''' Program records keyed by program name. A record is created on the first sight of a program
    ''' prefix and filled by getProgProps. The sort step and the output loop both look here before
    ''' creating a record, so each program is read from the Programs node at most once per load.
    ''' </summary>
    Private colProg As Collection
    ''' <summary>
    ''' Passed to findProps and to clsGetRootNames. loadTpy reads it itself only to write the debug
    ''' trace when flagDebug is set.
    ''' </summary>
    Private colProperty As Collection
    ''' <summary>
    ''' Names of symbols that are roots for output, stored with the name as both item and key so
    ''' that Contains(name) works. addSymbols adds the matching symbols that are not pointers or I/O
    ''' items, and the same object is shared with clsGetRootNames. A decorated symbol whose full
    ''' name is absent here is dropped from output unless flagScanAll is set.
    ''' </summary>
    Private colRoot As Collection
    ''' <summary>
    ''' Becomes True once a symbol carries the searched DATATYPE. loadTpy passes it ByRef to
    ''' addSymbols and hands it to findProps, and it ends the load early with result 0 while it is
    ''' still False.
    ''' </summary>
    Private hasPropertys As Boolean
    ''' <summary>
    ''' Symbols read from the Symbols node. addSymbols replaces this collection through its ByRef
    ''' parameter. The sort step then rebuilds it with only root or undecorated entries, in output
    ''' order, and the output loop reads it by 1-based index.
    ''' </summary>
    Private colSym As Collection
    ''' <summary>
    ''' Full variable paths excluded through EXCLUDE properties, keyed by their upper-case form.
    ''' addExclude is the only writer.
    ''' </summary>
    Private colExcl As Collection
    ''' <summary>
    ''' Attribute overrides from PRESET lines, with one clsAttributValues per upper-case target
    ''' path. It is handed to clsAttributValues through setColOverw in loadTpy.
    ''' </summary>
    Private colOverwAtt As Collection
    ''' <summary>
    ''' Default-value overrides from PRESET lines of the form target#DEFVALUE#value, keyed by the
    ''' upper-case target path. getTypeVal looks values up with the current cName path, and the
    ''' first entry stored for a path is the one kept.
    ''' </summary>
    Private colOverwDefVal As Collection
    ''' <summary>
    ''' Given to clsAttributValues through setColPropDef at the start of each load.
    ''' </summary>
    Private colPropDef As Collection
    ''' <summary>
    ''' Filled by setPresetDefs from PRESETDEF properties of symbols, programs and types, passed to
    ''' findProps, and given to clsAttributValues at load start.
    ''' </summary>
    Private colPresetDefs As Collection
    ''' <summary>
    ''' Sort buffer for the symbol order. Each key starts with a six-digit number built from the
    ''' program ORDER value and the arrival index, so enumerating Values follows that number.
    ''' </summary>
    Private colSymSort As SortedDictionary(Of String, clsTpyData)

    ''' <summary>
    ''' Set to True when something is written to the program builder (findFunc) or the global
    ''' builder (findGlobal). loadTpy clears both at its start, so after a load a caller can tell
    ''' whether either fragment received content.
    ''' </summary>
    Friend findGlobal, findFunc As Boolean
    ''' <summary>
    ''' The DATATYPE value being searched for. Property values are upper-cased and trimmed before
    ''' comparison but findProp itself is not, so it has to be supplied in upper case to match. The
    ''' value MSG also switches on message numbering and the message-task output.
    ''' </summary>
    Friend findProp As String
    ''' <summary>
    ''' When set, the matched DATATYPE property itself is added as an attribute to the symbols,
    ''' programs and types that carry it.
    ''' </summary>
    Friend flagWPropAtt As Boolean
    ''' <summary>
    ''' When set, insMsg also adds a PLCVarName attribute holding the current cName path.
    ''' </summary>
    Friend flagWPLCVarName As Boolean
    ''' <summary>
    ''' Next message number. loadTpy resets it to 1 and insMsg increments it after every message,
    ''' BOOL or not, so numbers follow the order in which message variables are emitted.
    ''' </summary>
    Friend msgid As Integer
    ''' <summary>
    ''' Set by insMsg when a message variable is not BOOL. At the end of an MSG load it stops the
    ''' message task from being written when BOOL messages also produced code.
    ''' </summary>
    Friend flagWriteMsgId As Boolean
    ''' <summary>
    ''' Message number of the latest non-BOOL message. The code that closes the element writes this
    ''' number as the element text instead of the type value, then resets it to 0.
    ''' </summary>
    Friend aktMsgId As Integer
    ''' <summary>
    ''' When True, which is the default, loadTpy reads the file as text and passes it through
    ''' decodePLCString before parsing. When False the file is parsed directly by XmlDocument.Load.
    ''' </summary>
    Friend flagCorrectCodepageError As Boolean = True
    ''' <summary>
    ''' Result returned by loadTpy after a full scan: 0 when it completed, 1 when the parser was
    ''' stopped.
    ''' </summary>
    Friend scannErr As Integer
    ''' <summary>
    ''' After an MSG import run this holds either the path of the written message file or a command
    ''' line that runs the import command file against the project. It is empty otherwise.
    ''' </summary>
    Friend msgCommand As String
    ''' <summary>
    ''' Enables the trace lines appended to sBD here and in clsVarName and clsGetRootNames.
    ''' </summary>
    Friend flagDebug As Boolean
    ''' <summary>
    ''' When set, multi-dimensional arrays inside types are reported in a message before being
    ''' skipped. They are skipped in either case.
    ''' </summary>
    Friend flagArrayMsg As Boolean
    ''' <summary>
    ''' Output for program members: one element per program, holding that program's symbols in
    ''' colSym order.
    ''' </summary>
    Friend sB As StringBuilder
    ''' <summary>
    ''' Output for global symbols, wrapped between &lt;Global.&gt; and &lt;/Global.&gt;.
    ''' </summary>
    Friend sBG As StringBuilder
    ''' <summary>
    ''' Debug trace shared with cName and clsGetRootNames. Close keeps it, so it can still be read
    ''' after Close.
    ''' </summary>
    Friend sBD As StringBuilder
    ''' <summary>
    ''' Structured-text code that insMsg collects for BOOL messages. loadTpy wraps it in an export
    ''' or XML import document at the end of an MSG load.
    ''' </summary>
    Private sBM As StringBuilder
    ''' <summary>
    ''' Builds the name path of the element being emitted. Callers push a part with add and pop it
    ''' with del in matching pairs. Its text is the key for PRESET overrides, EXCLUDE entries and
    ''' message variable names.
    ''' </summary>
    Private cName As clsVarName
    ''' <summary>
    ''' The Symbols, DataTypes and Programs nodes of the loaded document. Each one is Nothing when
    ''' the document lacks that section.
    ''' </summary>
    Private nSym As XmlNode = Nothing
    Private nTypes As XmlNode = Nothing
    Private nProgs As XmlNode = Nothing
    ''' <summary>
    ''' Created once with the instance and reused by every load. Close sets it to Nothing.
    ''' </summary>
    Private dom As New XmlDocument
    Sub New()

    End Sub
    ''' <summary>
    ''' Releases the output builders, the document and two of the nodes, but not sBD or the
    ''' collections. A caller has to read sB, sBG and the other results before calling this. Each
    ''' group of assignments sits in its own Try, so a failure in one group does not stop the next
    ''' from being cleared.
    ''' </summary>
    Friend Sub Close()
        Try
            sBG = Nothing
            sB = Nothing
            sBM = Nothing
        Catch ex As Exception

        End Try
        Try
            dom = Nothing
        Catch ex As Exception

        End Try
        Try
            nSym = Nothing
            nTypes = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the whole file text before it is parsed. Seven fixed single characters are replaced
    ''' by German umlauts and ß, and the two-character sequences /r, \r, /n and \n become carriage
    ''' return and line feed. The replacements apply everywhere in the text, in element names and
    ''' values alike. An exception returns the text as far as it had been replaced.
    ''' </summary>
    Private Function decodePLCString(str As String) As String
        Try
            str = str.Replace("ь", "ü")
            str = str.Replace("д", "ä")
            str = str.Replace("ц", "ö")
            str = str.Replace("Ь", "Ü")
            str = str.Replace("Д", "Ä")
            str = str.Replace("Ц", "Ö")
            str = str.Replace("Я", "ß")
            ' The slash and backslash forms are both accepted and replaced one after the other, so
            ' the text "/r/n" ends up as CR LF.
            str = str.Replace("/r", ChrW(13))
            str = str.Replace("\r", ChrW(13))
            str = str.Replace("/n", ChrW(10))
            str = str.Replace("\n", ChrW(10))
        Catch ex As Exception

        End Try
        Return str
    End Function

    ''' <summary>
    ''' Loads one file and produces sB, sBG and sBD, plus the message-task files for MSG. It returns
    ''' 1 when the document cannot be loaded or a setup step fails, 0 when nothing carries findProp,
    ''' and otherwise scannErr. The steps must run in this order: reset state, parse, collect
    ''' symbols, find properties and roots, sort, emit, then write the message output.
    ''' </summary>
    Friend Function loadTpy(tpy As String) As Long
        ' 1 = Error
        loadTpy = 1


        Try
            Dim x As Integer
            ' Closing tag of the program element that is currently open, or empty when no program
            ' element is open.
            Dim order As String = ""
            ' Program prefix of the last emitted symbol. It starts as "#", which differs from any
            ' prefix produced by Split, so the first program symbol opens an element.
            Dim currSym As String = "#"
            ' Program prefix of the following symbol, or "#" when no symbol follows.
            Dim nextSym1 As String = "#"
            ' Hands the shared override collections, the preset collections and the name builder
            ' to clsAttributValues before any attribute text is produced.
            Dim cAtt As New clsAttributValues
            scannErr = 0

            tpyFile = tpy
            msgCommand = ""
            ' Cleared at the start so that a stop requested in an earlier load does not end this
            ' one immediately.
            stopParsing = False
            hasPropertys = False
            ' Every collection and builder is recreated, so nothing from a previous load carries
            ' over. colRoot has to exist before addSymbols runs, because addSymbols adds roots to
            ' it.
            colProg = New Collection
            colSym = New Collection
            colRoot = New Collection
            colExcl = New Collection
            colOverwAtt = New Collection
            colOverwDefVal = New Collection
            colPropDef = New Collection
            colPresetDefs = New Collection
            sB = New StringBuilder
            sBG = New StringBuilder
            sBM = New StringBuilder
            sBD = New StringBuilder
            cName = New clsVarName
            flagWriteMsgId = False
            cName.debugMode = flagDebug
            cName.sBD = sBD
            cAtt.setColOverw(colOverwAtt)
            cAtt.setColPropDef(colPropDef)
            cAtt.setColPresetDefs(colPresetDefs)
            cAtt.setClsVarName(cName)
            findFunc = False
            findGlobal = False
            ' Message numbering restarts at 1 for each load, so message numbers are only unique
            ' within one generated task.
            msgid = 1
            showStatus("Load TPY ! " & findProp, True)
            Try
                ' With no resolver, loading does not fetch external DTDs or entities that the file
                ' refers to.
                dom.XmlResolver = Nothing
                If flagCorrectCodepageError Then
                    Dim s As String
                    ' File.ReadAllText takes the encoding from a byte-order mark and otherwise
                    ' reads UTF-8. The text is then corrected and parsed from the string with
                    ' LoadXml.
                    s = System.IO.File.ReadAllText(tpy)
                    s = decodePLCString(s)
                    dom.LoadXml(s)
                Else
                    dom.Load(tpy)
                End If

            Catch ex As Exception
                ' A document that cannot be read or parsed ends the load with result 1 before any
                ' symbol is read.
                msgBoxComm("Error Dom loadTpy File:" & tpy & vbCrLf & ex.ToString)
                Exit Function
            End Try

            Try
                showStatus("Load Symbols !", False)
                ' SelectSingleNode returns Nothing when the section is missing. In that case
                ' addSymbols fails inside its own handler and colSym stays empty.
                nSym = dom.SelectSingleNode("PlcProjectInfo/Symbols")

                Try
                    ' colSym and hasPropertys are passed ByRef, so addSymbols replaces the field
                    ' collection and can set the field flag. findProp and flagWPropAtt are passed
                    ' by value.
                    addSymbols(nSym, colSym, findProp, hasPropertys, flagWPropAtt)
                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    nTypes = dom.SelectSingleNode("PlcProjectInfo/DataTypes")
                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    nProgs = dom.SelectSingleNode("PlcProjectInfo/Programs")
                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                End Try
            Catch ex As Exception
                msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                Exit Function
            End Try

            ' With flagScanAll set, the property search, root discovery and sorting are skipped.
            ' colSym then stays in document order, and decorated symbols are emitted even when
            ' they are not roots.
            If flagScanAll Then
            Else
                Try
                    ' hasPropertys is passed here as well before it is tested below. A failure
                    ' here ends the load with result 1.
                    findProps(nTypes, findProp, colProperty, hasPropertys, colPresetDefs)
                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                    Exit Function
                End Try

                Try


                    ' Nothing carries findProp, so the load ends with result 0 and no element
                    ' output. For MSG, a .tpe file holding the COLLECT_MSG task with an empty
                    ' implementation replaces any existing file of that name, whether or not
                    ' flagImport is set.
                    If Not hasPropertys Then
                        If findProp = "MSG" Then
                            If flagImport Then


                                ' The output path drops the last four characters of the input path
                                ' and appends .tpe, so plc.tpy becomes plc.tpe. A path shorter
                                ' than four characters throws here and is reported by the handler
                                ' below.
                                Dim outFile1 As String = tpy.Substring(0, tpy.Length - 4) & ".tpe"
                                If System.IO.File.Exists(outFile1) Then
                                    System.IO.File.Delete(outFile1)
                                End If

                                ' The template declares a task that calls COLLECT_MSG, the program
                                ' with a msgCounter variable, and a global list with a 100-slot
                                ' UDINT array, its size, a write index and a DWORD priority mask.
                                Dim newMsgFileContent As String = "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & ">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST>;</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & " Folder=" & Chr(34) & Chr(34) & ">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>"


                                System.IO.File.WriteAllText(outFile1, newMsgFileContent)
                            Else
                                Dim outFile As String = tpy.Substring(0, tpy.Length - 4) & ".tpe"
                                If System.IO.File.Exists(outFile) Then
                                    System.IO.File.Delete(outFile)
                                End If

                                Dim newMsgFileContent As String = "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & ">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST>;</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & " Folder=" & Chr(34) & Chr(34) & ">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>"

                                System.IO.File.WriteAllText(outFile, newMsgFileContent)
                            End If
                        End If
                        ' The result code is cleared so that the early return reports success.
                        scannErr = 0
                        Return 0
                    End If

                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                    Exit Function
                End Try
                Try
                    ' Trace only: lists where the searched property was found, first among the
                    ' collected properties and then among the symbols.
                    If flagDebug Then
                        For Each v As clsTpyData In colProperty
                            If v.prop = findProp Then
                                sBD.AppendLine("Property " & v.prop & " found. Location:" & v.name & "   Deco:" & v.Deco & "  Type:" & v.type)
                            End If
                        Next
                        For Each v As clsTpyData In colSym
                            If v.prop = findProp Then
                                sBD.AppendLine("Property " & v.prop & " found. Location:" & v.name & "   Deco:" & v.Deco & "  Type:" & v.type)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    msgBoxComm("Error loadTpy (Debug)! " & vbCrLf & ex.ToString)
                End Try
                Try
                    ' colProperty, colRoot and the XML nodes are object references, so any names
                    ' that addAllRootSubs puts into colRoot are seen by the sort below. scannErr
                    ' and debugMode are copied as values.
                    Dim getRootN As New clsGetRootNames
                    getRootN.colProperty = colProperty
                    getRootN.nSym = nSym
                    getRootN.nTypes = nTypes
                    getRootN.colRoot = colRoot
                    getRootN.scannErr = scannErr
                    getRootN.debugMode = flagDebug
                    getRootN.sBD = sBD
                    getRootN.addAllRootSubs()
                    getRootN = Nothing
                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                    Exit Function
                End Try
                ' Sortieren
                Try
                    ' Filters and orders colSym. Only symbols that are roots or undecorated are
                    ' kept. Each kept symbol takes the ORDER value of its program, and the keys of
                    ' colSymSort decide the final sequence. sort records whether any ORDER above 0
                    ' was seen.
                    Dim sort As Boolean = False
                    Dim sortIndex As Integer = 0
                    Dim orderColl As New Collection
                    colSymSort = New SortedDictionary(Of String, clsTpyData)
                    For Each cls As clsTpyData In colSym
                        Dim ord As Integer = 0
                        ' A global symbol name starts with a dot, so v(0) is empty. No program
                        ' record is made for it and its ord stays 0.
                        Dim v() As String = cls.name.Split(".")
                        If Not v(0) = "" Then
                            If Not colProg.Contains(v(0)) Then
                                Dim cProg As New clsTpyData
                                cProg.Deco = cls.Deco
                                cProg.name = v(0)
                                ' getProgProps fills prop, propDesc, defValue, order and AttrText
                                ' of the new record from the Programs node. Its ORDER then applies
                                ' to every symbol of that program.
                                getProgProps(nProgs, cProg, v(0), flagWPropAtt)
                                colProg.Add(cProg, v(0))
                                ord = cProg.order
                            Else
                                Dim cProg As clsTpyData = colProg.Item(v(0))
                                ord = cProg.order
                            End If
                        End If
                        ' Roots come from addSymbols and clsGetRootNames. Undecorated entries
                        ' reach colSym only by carrying findProp, so they are kept directly.
                        If (colRoot.Contains(cls.name) Or cls.Deco = "") Then
                            cls.order = ord
                            If cls.order > 0 Then sort = True
                            ' Key = ord * 10000 + arrival index, zero-padded to six digits, then
                            ' "#" and the name. For example, a symbol of a program with ORDER 2
                            ' that is the 6th kept symbol gets "020005#MAIN.x". Numeric order
                            ' holds while the index stays below 10000 and the sum stays below
                            ' 1000000.
                            Dim key As String = Format(ord * 10000 + sortIndex, "000000") & "#" & cls.name
                            colSymSort.Add(key, cls)
                            orderColl.Add(cls)
                            sortIndex = sortIndex + 1
                        End If

                    Next
                    ' With no ORDER above 0, the filtered list orderColl is copied back in arrival
                    ' order. Otherwise the sorted values replace colSym.
                    If sort Then
                        colSym.Clear()
                        For Each va As clsTpyData In colSymSort.Values
                            colSym.Add(va)
                        Next
                    Else
                        colSym.Clear()
                        For Each va As clsTpyData In orderColl
                            colSym.Add(va)
                        Next
                        orderColl.Clear()
                    End If

                Catch ex As Exception
                    ' Any exception here is reported as duplicate names, whatever its cause.
                    ' colSym may then be left unfiltered or only partly rebuilt.
                    msgBoxComm("Double Named Symbols found ! " & vbCrLf & ex.ToString)
                End Try

                Try
                    If flagDebug Then
                        For Each cn As String In colRoot
                            sBD.AppendLine("Root Elements:" & cn)
                        Next
                    End If
                Catch ex As Exception
                    msgBoxComm("Error loadTpy (Debug)! " & vbCrLf & ex.ToString)
                End Try

            End If

            ' The global wrapper is opened even when no global symbol follows, so a run that
            ' reaches the end leaves at least an empty wrapper in sBG.
            sBG.AppendLine("<Global.>")

            ' Walks the prepared symbols by 1-based index so that the look-ahead at the bottom of
            ' the loop can read entry x + 1.
            For x = 1 To colSym.Count
                Dim cls As clsTpyData = Nothing
                Dim lastCls As clsTpyData = Nothing
                Dim v() As String
                Dim s As String = ""
                Dim insFuncSub As Boolean = False
                Dim insGlobSub As Boolean = False
                Dim sbFuncSub As New StringBuilder
                ' The name path restarts for each top-level symbol.
                cName.init()


                Try
                    cls = colSym.Item(x)
                    If cls Is Nothing Then
                        Continue For
                    End If
                    showStatus("Scan Symbol: " & cls.name, False)
                Catch ex As Exception
                    msgBoxComm("Error loadTpy (colSym)! " & vbCrLf & ex.ToString)
                End Try

                Try
                    ' Array symbols at the top level are reported and skipped.
                    If cls.isArray Then
                        msgBoxComm("!Root Array not supported!")
                        Continue For
                    End If

                    ' Only names with exactly one dot are handled. ".x" gives ("", "x") for a
                    ' global and "MAIN.x" gives ("MAIN", "x") for a program member. "MAIN.fb.x"
                    ' has three parts and is reported and skipped.
                    v = cls.name.Split(".")
                    If Not v.GetUpperBound(0) = 1 Then
                        msgBoxComm("Symbol not supported ! " & cls.name)
                        Continue For
                    End If

                    'If decorated only
                    If v(0) = "" Then
                        ' For decorated symbols the variable name is left out of the path here,
                        ' because insDecoVar pushes it itself. Program members start their path
                        ' with the program name.
                        If cls.Deco = "" Then cName.add(v(1))
                    Else
                        'Program
                        cName.add(v(0))
                        If cls.Deco = "" Then cName.add(v(1))
                    End If
                    s = ""
                    ' Cleared before the symbol's own value is computed, so only an insMsg call
                    ' for this symbol can set it.
                    aktMsgId = 0
                    ' Records VARTYPE and the type value in the symbol's own attribute set, which
                    ' the next line turns into attribute text. The return value is discarded, and
                    ' the element text is computed again further down.
                    getTypeVal(cls.type, cls.defValue, cls.AttrText)
                    s = cls.AttrText.ToString(cName.ToString)

                    ' In MSG runs, an undecorated message variable gets its MSGID, and optionally
                    ' PLCVarName, appended to s. For BOOL it also gets a check added to sBM, with
                    ' the PRIOR attribute choosing the priority bit.
                    If findProp = "MSG" Then
                        If cls.prop = "MSG" Then
                            If cls.Deco = "" Then insMsg(s, cls.type, cls.AttrText.item("PRIOR"))
                        End If
                    End If


                    ' Decorated symbols are expanded through their type. Before anything is
                    ' written, the symbol and then its program can set flagInsAll or flagInsNone.
                    ' A matching propDesc of "0" sets insNone, and any other matching propDesc,
                    ' including "1" and empty, sets insAll. Both flags can end up True, and
                    ' insDecoVar then lets insNone win.
                    If (cls.Deco <> "") Then
                        Dim flagInsAll As Boolean = False
                        Dim flagInsNone As Boolean = False
                        ' Non-root decorated symbols are dropped unless flagScanAll is set. The
                        ' check uses the full dotted name, so it has to run before the name is
                        ' shortened below.
                        If Not colRoot.Contains(cls.name) Then
                            If Not flagScanAll Then Continue For
                        End If
                        If cls.prop = findProp Then
                            If cls.propDesc = "1" Then
                                If flagDebug Then sBD.AppendLine("Find Prop Insert All=1  :" & findProp)
                                flagInsAll = True
                            End If
                            If cls.propDesc = "0" Then
                                If flagDebug Then sBD.AppendLine("Find Prop Insert All=0  :" & findProp)
                                flagInsNone = True
                            Else
                                flagInsAll = True
                            End If
                        End If

                        'Insert Variable name into collection
                        cls.name = v(v.GetUpperBound(0))
                        ' insert symbol
                        If v(0) = "" Then
                            ' The name was just shortened to the bare variable name, which
                            ' insDecoVar uses as the element name. For a global, insGlobSub comes
                            ' back True only if something was inserted, and otherwise nothing is
                            ' written for the symbol.
                            insDecoVar(nSym, nTypes, cls, sbFuncSub, insGlobSub, flagInsAll, flagInsNone)
                            If Not insGlobSub Then Continue For
                        Else
                            ' insert Programm
                            If Not colProg.Contains(v(0)) Then
                                ' Usually the sort step has already created the program record.
                                ' When sorting was skipped, the record is created here instead.
                                lastCls = New clsTpyData
                                lastCls.name = v(0)
                                lastCls.Deco = cls.Deco
                                getProgProps(nProgs, lastCls, v(0), flagWPropAtt)
                                colProg.Add(lastCls, v(0))
                            Else
                                lastCls = colProg.Item(v(0))
                            End If
                            ' The program's own DATATYPE and Desc add to the flags in the same way
                            ' as the symbol's, so a program marked with findProp spreads its
                            ' choice to all of its members.
                            If Not lastCls Is Nothing Then
                                If lastCls.prop = findProp Then
                                    If lastCls.propDesc = "1" Then flagInsAll = True
                                    If lastCls.propDesc = "0" Then flagInsNone = True Else flagInsAll = True
                                End If
                            End If
                            ' Program members follow the same rule: nothing is written for the
                            ' symbol unless insDecoVar inserted something.
                            insDecoVar(nSym, nTypes, cls, sbFuncSub, insFuncSub, flagInsAll, flagInsNone)

                            If Not insFuncSub Then Continue For
                        End If
                    Else
                        ' An undecorated symbol is only written when its DATATYPE matches
                        ' findProp.
                        If Not findProp = cls.prop Then
                            msgBoxComm("Property aus Symbol is ungleich! " & findProp & "/" & cls.prop)
                            Continue For
                        End If
                    End If

                    ' decorated: name without startsymbol

                    If v(0) = "" Then
                        ' Undecorated global: opens its element with the attribute text s. The
                        ' value and closing tag follow below.
                        If cls.Deco = "" Then
                            sBG.Append("<" & v(1) & s & ">")
                            findGlobal = True
                        End If
                    Else
                        ' A new program prefix closes the previous program element if it is still
                        ' open, then opens an element for this program carrying the program's
                        ' attribute text. order keeps the matching closing tag.
                        If currSym <> v(0) Then
                            If Not order = "" Then
                                sB.AppendLine(order)
                                order = ""
                            End If

                            Dim t As String = ""
                            ' lastCls is only set in the decorated branch, so undecorated members
                            ' look their program up in colProg. Without a record, the element
                            ' opens with no attributes.
                            If lastCls Is Nothing Then
                                If colProg.Contains(v(0)) Then
                                    lastCls = colProg.Item(v(0))
                                End If
                            End If
                            If Not lastCls Is Nothing Then
                                t = lastCls.AttrText.ToString()
                            End If
                            sB.AppendLine("<" & v(0) & t & ">")
                            order = "</" & v(0) & ">"
                            findFunc = True

                        End If
                        ' An undecorated program member opens its own element inside the program
                        ' element.
                        If cls.Deco = "" Then
                            'found safety subitem
                            sB.Append("<" & v(1) & s & ">")
                            findFunc = True
                        End If
                    End If
                    ' Remembered so that the next symbol of the same program does not open a
                    ' second program element.
                    currSym = v(0)

                    If cls.Deco = "" Then
                        If flagDebug Then sBD.AppendLine("Find Prop:" & findProp)
                        Dim dType As String = cls.type
                        Dim defVal As String = cls.defValue
                        Dim returnTypeval As String = ""
                        Dim cAtt1 As clsAttributValues = Nothing
                        ' getTypeVal is called with no attribute set, so only its return text is
                        ' used. That is "0" or a numeric default for numeric types, and a single
                        ' space or the escaped default for STRING.
                        returnTypeval = getTypeVal(dType, defVal, cAtt1)
                        ' A non-BOOL message writes its message number as the element text in
                        ' place of the value.
                        If aktMsgId > 0 Then
                            If v(0) = "" Then
                                sBG.Append(aktMsgId.ToString())
                            Else
                                sB.Append(aktMsgId.ToString())
                            End If
                            aktMsgId = 0
                        Else
                            If v(0) = "" Then
                                sBG.Append(returnTypeval)
                            Else
                                sB.Append(returnTypeval)
                            End If
                        End If

                    Else
                        ' For decorated symbols, the sub-tree that insDecoVar built is appended to
                        ' the builder that matches the symbol's scope.
                        If insFuncSub Then
                            sB.Append(sbFuncSub.ToString)
                            findFunc = True
                        End If
                        If insGlobSub Then
                            sBG.Append(sbFuncSub.ToString)
                            findGlobal = True
                        End If
                    End If

                    'next is program (end)
                    If v(0) = "" Then
                        ' Undecorated symbols close their own element. Decorated ones were closed
                        ' inside the collected sub-tree.
                        If cls.Deco = "" Then sBG.AppendLine("</" & v(1) & ">")
                    Else
                        If cls.Deco = "" Then sB.AppendLine("</" & v(1) & ">")
                        ' The look-ahead reads the next symbol's full name, which has not been
                        ' shortened yet, and closes the program element when the next symbol
                        ' belongs to another program or when no symbol follows. It compares
                        ' prefixes only, whether or not that next symbol will be written.
                        If x < colSym.Count Then
                            Dim cls1 As clsTpyData = colSym(x + 1)
                            v = cls1.name.Split(".")
                            nextSym1 = v(0)
                        Else
                            nextSym1 = "#"
                        End If
                        If Not nextSym1 = currSym Then
                            'insert order

                            sB.AppendLine(order)
                            order = ""
                        End If
                    End If

                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    ' A stop ends the loop after the current symbol and returns 1. sB and sBG keep
                    ' what was written so far, without the closing tags, and no message files are
                    ' written.
                    If stopParsing Then Exit For
                Catch ex As Exception
                    msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)
                End Try
                If stopParsing Then
                    msgBoxComm("Parser stopped !")
                    scannErr = 1
                    loadTpy = scannErr
                    Exit Function

                End If
            Next

            ' Closes a program element that is still open, for example when the loop ended on a
            ' symbol that was skipped.
            If Not order = "" Then
                sB.AppendLine(order)
                order = ""
            End If
            sBG.AppendLine("</Global.>")
            ' At the end of an MSG run, the code in sBM is written only when no non-BOOL message
            ' was found. Mixing BOOL and other message types produces a report and no file.
            If findProp = "MSG" And Not stopParsing Then
                Dim outFile As String = tpy.Substring(0, tpy.Length - 4) & ".tpe"
                If sBM.Length > 0 Then
                    If flagWriteMsgId Then
                        msgBoxComm("Mixed Msg Types found!" & vbCrLf & _
                                    "Use " & Chr(34) & "BOOL" & Chr(34) & " or " & Chr(34) & "UDINT" & Chr(34) & " " & vbCrLf & _
                                    "Message Task not written!")
                    Else
                        ' With flagImport, TwinCAT 3 gets the raw message code in a -MSG.txt file
                        ' and its path in msgCommand. Other versions get a -MSG.exp export wrapped
                        ' with the program header and the global variable list, plus a -MSG.cmd
                        ' import script, and msgCommand becomes the command line that runs that
                        ' script.
                        If flagImport Then
                            Dim cmdcont As String = ""
                            If cTypParser.TwinCATVersion = 3 Then
                                outFile = tpy.Substring(0, tpy.Length - 4) & "-MSG.txt"
                            Else
                                outFile = tpy.Substring(0, tpy.Length - 4) & "-MSG.exp"
                                ' The prologue declares COLLECT_MSG, clears every slot of
                                ' collect_msg_current_array and resets the index and the priority
                                ' mask on each cycle, so the message checks that follow start from
                                ' an empty list.
                                sBM.Insert(0, "(* @NESTEDCOMMENTS := 'Yes' *)" & vbCrLf & _
                                           "(* @PATH := '' *)" & vbCrLf & _
                                           "(* @OBJECTFLAGS := '0, 8' *)" & vbCrLf & _
                                           "(* @SYMFILEFLAGS := '2048' *)" & vbCrLf & _
                                           "PROGRAM COLLECT_MSG" & vbCrLf & _
                                           "VAR" & vbCrLf & _
                                           "   msgCounter : UDINT;" & vbCrLf & _
                                            "END_VAR" & vbCrLf & _
                                            "(* @END_DECLARATION := '0' *)" & vbCrLf & _
                                            "collect_msg_cur_index := 0;" & vbCrLf & _
                                            "collect_msg_current_prior := 0;" & vbCrLf & _
                                            "FOR collect_msg_cur_index := 0 TO collect_msg_max_msg - 1 BY 1 DO" & vbCrLf & _
                                           "   collect_msg_current_array[collect_msg_cur_index] := 0;" & vbCrLf & _
                                            "END_FOR;" & vbCrLf & _
                                            "collect_msg_cur_index := 0;" & vbCrLf & vbCrLf)
                                ' The epilogue ends the program and appends the global variable
                                ' list that the message checks write into.
                                sBM.Append(vbCrLf & "END_PROGRAM" & vbCrLf & _
                                           "(* @NESTEDCOMMENTS := 'Yes' *)" & vbCrLf & _
                                           "(* @GLOBAL_VARIABLE_LIST := 'Global_Variables_COLLECT_MSG' *)" & vbCrLf & _
                                           "(* @PATH := '' *)" & vbCrLf & _
                                           "(* @OBJECTFLAGS := '0, 8' *)" & vbCrLf & _
                                           "(* @SYMFILEFLAGS := '2048' *)" & vbCrLf & _
                                           "VAR_GLOBAL" & vbCrLf & _
                                            "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & _
                                            "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & _
                                            "   collect_msg_cur_index : UDINT;" & vbCrLf & _
                                            "   collect_msg_current_prior : DWORD;" & vbCrLf & _
                                            "END_VAR" & vbCrLf & _
                                            "(* @OBJECT_END := 'Global_Variables_COLLECT_MSG' *)" & vbCrLf & _
                                            "(* @CONNECTIONS := Global_Variables_COLLECT_MSG" & vbCrLf & _
                                            "FILENAME : ''" & vbCrLf & _
                                            "FILETIME : 0" & vbCrLf & _
                                           "EXPORT : 0" & vbCrLf & _
                                           "NUMOFCONNECTIONS : 0" & vbCrLf & _
                                            "*)")

                            End If


                            ' An existing output file is deleted first and then written again in
                            ' full.
                            If System.IO.File.Exists(outFile) Then
                                System.IO.File.Delete(outFile)
                            End If
                            System.IO.File.WriteAllText(outFile, sBM.ToString)
                            If cTypParser.TwinCATVersion = 3 Then
                                msgCommand = outFile
                            Else
                                ' The command script replaces existing objects, imports the
                                ' written file and saves the project. The placeholder is replaced
                                ' with the real path below.
                                cmdcont = "replace yesall " & vbCrLf & _
                                    "project import " & Chr(34) & "#IMPORTFILE#" & Chr(34) & vbCrLf & _
                                    "file save"
                                ' A path containing Ä, Ö or Ü, in either case, is reported, but
                                ' the files are still written.
                                If outFile.ToUpper.Contains("Ö") Then msgBoxComm("Umlaute sind in Pfadangaben nicht erlaubt! " & vbCrLf & outFile)
                                If outFile.ToUpper.Contains("Ü") Then msgBoxComm("Umlaute sind in Pfadangaben nicht erlaubt! " & vbCrLf & outFile)
                                If outFile.ToUpper.Contains("Ä") Then msgBoxComm("Umlaute sind in Pfadangaben nicht erlaubt! " & vbCrLf & outFile)


                                cmdcont = cmdcont.Replace("#IMPORTFILE#", outFile)
                                ' write import Command file
                                outFile = tpy.Substring(0, tpy.Length - 4) & "-MSG.cmd"
                                If System.IO.File.Exists(outFile) Then
                                    System.IO.File.Delete(outFile)
                                End If
                                System.IO.File.WriteAllText(outFile, cmdcont)
                                ' Command line for the PLC control program. Both placeholders are
                                ' filled in: the project path, derived from the input path with
                                ' .pro, and the command script path.
                                cmdcont = "C:\TwinCAT\Plc\TCatPlcCtrl.exe " & Chr(34) & "#PLCFILE#" & Chr(34) & "  /cmd " & Chr(34) & "#IMPORTCMDFILE#" & Chr(34)
                                cmdcont = cmdcont.Replace("#IMPORTCMDFILE#", outFile)
                                outFile = tpy.Substring(0, tpy.Length - 4) & ".pro"

                                cmdcont = cmdcont.Replace("#PLCFILE#", outFile)
                                msgCommand = cmdcont
                            End If
                        Else

                            'create msg file only
                            sBM.Insert(0, "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & ">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST><![CDATA[" & _
                                       "collect_msg_cur_index := 0;" & vbCrLf & vbCrLf & _
                                        "collect_msg_current_prior := 0;" & vbCrLf & vbCrLf & _
                                        "FOR collect_msg_cur_index := 0 TO collect_msg_max_msg - 1 BY 1 DO" & vbCrLf & _
                                        "   collect_msg_current_array[collect_msg_cur_index] := 0;" & vbCrLf & _
                                        "END_FOR;" & vbCrLf & vbCrLf & _
                                        "collect_msg_cur_index := 0;" & vbCrLf & vbCrLf & vbCrLf)
                            ' Without flagImport, the code goes as CDATA into the ST section of a
                            ' .tpe import document, after the same clearing prologue. The CDATA
                            ' section is closed here, before the remaining task and global-list
                            ' markup.
                            sBM.Append("]]>")

                            sBM.Append("</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & " Folder=" & Chr(34) & Chr(34) & ">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>")

                            If System.IO.File.Exists(outFile) Then
                                System.IO.File.Delete(outFile)
                            End If
                            System.IO.File.WriteAllText(outFile, sBM.ToString)
                        End If
                    End If
                Else
                    ' With no BOOL message code, a template with an empty implementation is
                    ' written to the .tpe path. If non-BOOL messages were found, no file is
                    ' written at all.
                    If Not flagWriteMsgId Then
                        System.IO.File.WriteAllText(outFile, "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & ">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST>;</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=" & Chr(34) & "1" & Chr(34) & " ReadOnly=" & Chr(34) & "0" & Chr(34) & " Folder=" & Chr(34) & Chr(34) & ">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>")
                    End If
                End If
            End If
        Catch ex As Exception
            msgBoxComm("Error loadTpy ! " & vbCrLf & ex.ToString)

        End Try
        ' A stop noticed only after the loop still turns the result into 1.
        If stopParsing Then
            msgBoxComm("Parser stopped !")
            scannErr = 1
        Else
        End If
        ' Result for a run that reached the end: scannErr, which is 0 unless the parser was
        ' stopped.
        loadTpy = scannErr
    End Function

    ''' <summary>
    ''' Emits the XML for one variable whose type is decorated, using the DataTypes entry whose Name
    ''' carries that Decoration. The result is built in a local builder and is appended to ssb, with
    ''' flagIns set, only when this variable or something below it is inserted. It calls itself for
    ''' types derived from another decorated type and calls insSubVars for each SubItem, which calls
    ''' back here, so the recursion follows the type tree. insAll and insNone travel downwards by
    ''' value. The function returns 1 on every path.
    ''' </summary>
    Public Function insDecoVar(nSym As XmlNode, nTypes As XmlNode, c As clsTpyData, ByRef ssb As StringBuilder, ByRef flagIns As Boolean, insAll As Boolean, insNone As Boolean) As Long
        Dim nDecoName As XmlNode = Nothing ' Contains attribut "Name"
        Dim nRealType As XmlNode = Nothing  ' Contains the Type
        Dim nVarName As XmlNode = Nothing  ' Contains the Name Of the symbol
        Dim nSub As XmlNode = Nothing

        Dim RealNodeName As String = ""
        Dim decoName As String = ""
        Dim dType As String = ""
        ' Upper array bound taken from ArrayInfo. For non-arrays it stays 0, like arrLbound, and
        ' equal bounds select the scalar path below.
        Dim arrLen As Integer
        Dim arrLbound As Integer = 0
        Dim arrIndex As Integer = 0
        Dim insText As String = ""
        Dim cAtt As New clsAttributValues
        Dim propName As String = ""
        Dim propDesc As String = ""
        Dim nDecoInfos As XmlNode = Nothing
        ' Whether this variable itself is inserted, decided from its DATATYPE property and the
        ' inherited insAll and insNone.
        Dim flagInsVar As Boolean = False
        Dim sB As New StringBuilder
        ' Whether sB is appended to the caller's builder. It is passed ByRef to insSubVars and to
        ' the nested insDecoVar, so any inserted child turns it on.
        Dim mergeElem As Boolean = False
        ' PRESET and EXCLUDE values from the type's properties. They are registered later against
        ' the current name path.
        Dim colIn As New Microsoft.VisualBasic.Collection
        Dim colEx As New Microsoft.VisualBasic.Collection
        Dim dfVal As String = ""
        Dim msgVarTyp As String = ""
        ' TABLEVIEW value of the type. In WATCH runs it asks for an array to be written as a
        ' single table element.
        Dim arrYesNo As Boolean = False
        insDecoVar = 1
        Try
            ' A stop request ends the expansion before the type is looked up.
            If stopParsing Then Exit Function
        Catch ex As Exception
            msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
        End Try
        Try

            ' The XPath query places c.Deco inside single quotes. A decoration containing a quote
            ' makes the query throw, and that is reported as not found.
            Dim nlist As XmlNodeList = nTypes.SelectNodes("DataType/Name[@Decoration='" & c.Deco & "']")
            Select Case nlist.Count
                ' No matching type: silent for TwinCAT 3 and reported otherwise. Either way
                ' nothing is inserted.
                Case 0
                    If cTypParser.TwinCATVersion = 3 Then
                        Exit Function
                    Else
                        msgBoxComm("Decoration not found!" & vbCrLf & "Seach: " & "DataType/Name[@Decoration='" & c.Deco & "'] Name:" & c.name)
                        Exit Function
                    End If
                Case 1
                    nDecoName = nlist(0)
                ' Several types share the decoration. The one whose name equals c.type, ignoring
                ' case, is chosen, and if several match, the last one wins.
                Case Else
                    nDecoName = Nothing
                    For Each n As XmlNode In nlist
                        If n.InnerText.ToUpper = c.type.ToUpper Then nDecoName = n
                    Next
                    If nDecoName Is Nothing Then

                        msgBoxComm("Decoration not found!" & vbCrLf & "Seach: " & "DataType/Name[@Decoration='" & c.Deco & "'] Name:" & c.name)
                        Exit Function
                    End If
            End Select
        Catch ex As Exception
            msgBoxComm("Decoration not found!" & vbCrLf & "Seach: " & "DataType/Name[@Decoration='" & c.Deco & "'] Name:" & c.name)
            Exit Function

        End Try
        Try
            If nDecoName Is Nothing Then
                msgBoxComm("Decoration not found!" & vbCrLf & "Seach is nothing: " & "DataType/Name[@Decoration='" & c.Deco & "'] Name:" & c.name)
                Exit Function

            End If
        Catch ex As Exception
            msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
        End Try
        Try

            ' The parent DataType element holds Name, Type, SubItem, ArrayInfo and Properties.
            nDecoInfos = nDecoName.ParentNode
        Catch ex As Exception
            msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
        End Try
        Try

            ' Type holds the base type, and Name the data type's own name, which is the name given
            ' to the nested record below.
            nRealType = nDecoInfos.SelectSingleNode("Type")
            nVarName = nDecoInfos.SelectSingleNode("Name")
            RealNodeName = nVarName.InnerText
        Catch ex As Exception
            msgBoxComm("Subname not found !" & ex.ToString & nDecoName.ParentNode.InnerText.ToString)
        End Try


        Try
            ' Function block parameters marked InOut are skipped entirely, as are pointer types in
            ' the next block. These early exits leave flagIns and ssb untouched.
            Dim nFBInOut As XmlNode = nVarName.SelectSingleNode("@FbParameter") ' FbParameter
            If Not nFBInOut Is Nothing Then
                Dim Io As String = ""
                Io = nFBInOut.InnerText
                If Io = "InOut" Then
                    If flagDebug Then sBD.AppendLine("InOut Found " & nVarName.InnerText & "  Sub:" & RealNodeName)
                    Exit Function
                End If
            End If
        Catch ex As Exception
            msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
        End Try
        Try
            If Not nRealType Is Nothing Then
                Dim nfbPt As XmlNode = nRealType.SelectSingleNode("@Pointer")  ' Pointer
                If Not nfbPt Is Nothing Then
                    Dim Pt As String = ""
                    Pt = nfbPt.InnerText
                    If Pt = "1" Then
                        If flagDebug Then sBD.AppendLine("Pointer Found " & nVarName.InnerText & "  Sub:" & RealNodeName)
                        Exit Function
                    End If
                End If
            End If
        Catch ex As Exception
            msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
        End Try

        Try

            Try
                Dim nlistSub As XmlNodeList = Nothing
                Try

                    ' Members of the type. Each one is expanded by insSubVars after the variable's
                    ' own element has been opened.
                    nlistSub = nDecoInfos.SelectNodes("SubItem")
                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar (nSub) ! " & vbCrLf & ex.ToString)
                End Try
                Try

                    propName = ""
                    ' Reads the type's Properties. ITEMTYPE Output, Input or InOut skips the whole
                    ' variable. EXCLUDE and PRESET values are kept for later registration,
                    ' PRESETDEF goes to colPresetDefs, and DEFVALUE gives an XML-escaped default.
                    ' Every other property becomes an attribute, with its Desc where it has one.
                    nSub = nDecoInfos.SelectSingleNode("Properties")
                    Try
                        If Not nSub Is Nothing Then
                            For Each nEach As XmlNode In nSub.ChildNodes
                                Dim propName1 As String
                                Try

                                    propName1 = nEach.SelectSingleNode("Name").InnerText

                                    Select Case propName1.ToUpper.Trim
                                        Case "ITEMTYPE"
                                            Try
                                                Dim nditemType As String = nEach.SelectSingleNode("Value").InnerText
                                                Select Case nditemType.ToUpper
                                                    Case "OUTPUT"
                                                        If flagDebug Then sBD.AppendLine("Output Found " & nVarName.InnerText)
                                                        Exit Function
                                                    Case "INPUT"
                                                        If flagDebug Then sBD.AppendLine("Input Found " & nVarName.InnerText)
                                                        Exit Function
                                                    Case "INOUT"
                                                        If flagDebug Then sBD.AppendLine("InOut Found " & nVarName.InnerText)
                                                        Exit Function
                                                    Case Else
                                                End Select
                                            Catch ex As Exception
                                                ' A failure to read the ITEMTYPE value also skips
                                                ' the variable.
                                                Exit Function
                                            End Try
                                        Case "EXCLUDE"
                                            Try
                                                colEx.Add(nEach.SelectSingleNode("Value").InnerText)
                                            Catch ex As Exception

                                            End Try

                                        Case "PRESET"
                                            Try
                                                colIn.Add(nEach.SelectSingleNode("Value").InnerText)
                                            Catch ex As Exception

                                            End Try
                                        Case "PRESETDEF"
                                            Try
                                                setPresetDefs(nEach, colPresetDefs)
                                            Catch ex As Exception

                                            End Try
                                        Case "DATATYPE"
                                            ' DATATYPE entries are checked until one matches
                                            ' findProp. A non-matching value is cleared so the
                                            ' next entry is tried, and once one matches, later
                                            ' entries are ignored.
                                            If propName = "" Then
                                                Try
                                                    propName = nEach.SelectSingleNode("Value").InnerText.ToUpper.Trim
                                                Catch ex As Exception
                                                    propName = ""
                                                End Try
                                                If propName = findProp Then
                                                    Try
                                                        Dim nDesc As XmlNode = nEach.SelectSingleNode("Desc")
                                                        If Not nDesc Is Nothing Then propDesc = nDesc.InnerText.Trim
                                                    Catch ex As Exception
                                                        propDesc = ""
                                                    End Try
                                                    If flagWPropAtt Then
                                                        Try
                                                            cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText)
                                                        Catch ex As Exception

                                                        End Try

                                                    End If
                                                Else
                                                    propName = ""
                                                End If
                                            End If
                                        Case "DEFVALUE"
                                            Try
                                                ' SecurityElement.Escape replaces <, >, &, quotes
                                                ' and apostrophes with XML entities.
                                                dfVal = System.Security.SecurityElement.Escape(nEach.SelectSingleNode("Value").InnerText)
                                            Catch ex As Exception

                                            End Try
                                        Case "DEFTEXT"
                                            Try

                                            Catch ex As Exception

                                            End Try
                                            Try
                                                cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText)
                                            Catch ex As Exception

                                            End Try
                                        Case "TABLEVIEW"
                                            Try
                                                ' The Value text is converted to Boolean. A value
                                                ' that does not convert throws and is swallowed,
                                                ' which leaves arrYesNo False and the TABLEVIEW
                                                ' attribute unrecorded.
                                                arrYesNo = nEach.SelectSingleNode("Value").InnerText
                                                Try
                                                    cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText)
                                                Catch ex As Exception

                                                End Try


                                            Catch ex As Exception

                                            End Try

                                        Case Else
                                            ' annotation or all other unsupported 
                                            Try
                                                Dim att1 As String = ""
                                                Try
                                                    Dim attDesc As XmlNode = nEach.SelectSingleNode("Desc")
                                                    If Not attDesc Is Nothing Then att1 = attDesc.InnerText.Trim
                                                Catch ex As Exception

                                                End Try

                                                cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText, att1)
                                            Catch ex As Exception

                                            End Try

                                    End Select
                                Catch ex As Exception

                                End Try

                            Next
                        End If
                    Catch ex As Exception
                        msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
                    End Try
                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)

                End Try

                Try
                    ' The base type's own Decoration names a further decorated type, which is
                    ' expanded recursively further down.
                    If Not nRealType Is Nothing Then
                        dType = nRealType.InnerText
                        Try
                            Dim decoRef As XmlNode = nRealType.SelectSingleNode("@Decoration")
                            If decoRef Is Nothing Then
                                decoName = ""
                            Else
                                decoName = decoRef.Value
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                    decoName = ""
                End Try

                ' STRING(n) types carry a decoration but are handled as plain strings, as in
                ' addSymbols.
                If Not decoName = "" Then
                    If dType.StartsWith("STRING(") Then decoName = ""
                End If

                ' Check if Property is set to insert this Var

                Select Case propDesc
                    ' Inclusion rule. A matching DATATYPE with Desc "0" excludes this variable and
                    ' everything below it, and "1" includes it and everything below it. An empty
                    ' Desc includes the variable when it matches or when insAll came from above,
                    ' and insNone from above takes precedence. Any other Desc leaves it out
                    ' without changing the inherited flags.
                    Case "0"
                        If propName = findProp Then
                            If flagDebug Then sBD.AppendLine("Find Prop Insert All=0  :" & findProp)
                            insAll = False
                            flagInsVar = False
                            insNone = True
                        End If
                    Case "1"
                        If propName = findProp Then
                            If flagDebug Then sBD.AppendLine("Find Prop Insert All=1  :" & findProp)
                            insAll = True
                            flagInsVar = True
                            insNone = False
                        End If
                    Case ""
                        If propName = findProp Then
                            If flagDebug Then sBD.AppendLine("Find Prop :" & findProp)
                            flagInsVar = True
                        End If
                        If insAll Then
                            flagInsVar = True
                            If flagDebug Then sBD.AppendLine("Find insAll:" & findProp)
                        End If
                        If insNone Then
                            flagInsVar = False
                            If flagDebug Then sBD.AppendLine("Find insNone:" & findProp)
                        End If
                    Case Else
                End Select

                ' flagIns is the caller's flag, so the caller learns of the insertion before the
                ' XML is built.
                If flagInsVar Then
                    mergeElem = True
                    flagIns = True
                End If
                Try
                    ' Array types are recognized by the type name starting with ARRAY.
                    If nDecoName.InnerText.StartsWith("ARRAY") Then
                        ' Arraywerte in cAtt flaggen
                        Dim nArrInfo As XmlNodeList = nDecoInfos.SelectNodes("ArrayInfo")
                        If Not nArrInfo Is Nothing Then
                            ' More than one ArrayInfo means a multi-dimensional array. Such arrays
                            ' are skipped and nothing is inserted.
                            If nArrInfo.Count > 1 Then
                                If flagArrayMsg Then msgBoxComm("Arrays like this [0..x,0..y] are not supported ! " & c.name & " " & nVarName.InnerText)
                                Exit Function
                                'mehrere Arraybausteine [0..1][0..2]
                            Else
                                Dim nLBoundArr As XmlNode = nArrInfo(0).SelectSingleNode("LBound")
                                Dim nElemnts As XmlNode = nArrInfo(0).SelectSingleNode("Elements")
                                ' Counts the case-insensitive occurrences of ARRAY in the type
                                ' name. More than one means an array of arrays, and RealNodeName
                                ' then takes the record's name.
                                Dim countArr As Integer = System.Text.RegularExpressions.Regex.Matches(RealNodeName, "ARRAY", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count
                                arrLbound = nLBoundArr.InnerText

                                ' arrLen is the upper bound. LBound 1 with 10 Elements gives 1 +
                                ' 10 - 1 = 10, so indices 1 to 10 are produced. A single-element
                                ' array has arrLbound equal to arrLen and takes the scalar path.
                                arrLen = arrLbound + CLng(nElemnts.InnerText) - 1
                                arrIndex = arrLbound
                                If countArr > 1 Then RealNodeName = c.name
                                If flagInsVar Then
                                    mergeElem = True
                                    flagIns = True
                                    insAll = True
                                    ' In WATCH runs, an array marked as a table, by the type's
                                    ' TABLEVIEW or the record's tab flag, is written as one
                                    ' element carrying ARRAYTABLE and ARRAYDIM instead of one
                                    ' element per index. The jump skips element, member and
                                    ' nested-type expansion.
                                    If findProp = "WATCH" Then
                                        If countArr <= 2 Then

                                            If arrYesNo = True Or c.tab Then
                                                cName.add(c.name)
                                                For Each va As String In colIn
                                                    addOverwrite(cName.ToString, va)
                                                Next
                                                For Each va As String In colEx
                                                    addExclude(cName.ToString, va)
                                                Next

                                                ' When the record itself is marked as a table, its
                                                ' attributes replace those read from the type.
                                                If c.tab Then cAtt = c.AttrText
                                                cAtt.add("ARRAYTABLE", c.name)
                                                cAtt.add("ARRAYDIM", countArr)

                                                insText = cAtt.ToString(cName.ToString)

                                                sB.Append("<" & c.name & insText & " >")
                                                sB.AppendLine("</" & c.name & ">")
                                                ' Pops the name pushed for the table element so the
                                                ' path is back to its parent.
                                                cName.del()
                                                GoTo insertResult
                                            End If

                                        End If
                                    End If
                                End If
                            End If

                        End If

                    Else
                        ' Non-array types pass their name to the attribute set as typname.
                        cAtt.typname = nDecoName.InnerText
                    End If
                Catch ex As Exception

                End Try

' Start of one pass. Arrays come back here once per index through the GoTo further down, and
' scalars pass once. Message state and the index marker are reset on every pass.
loopArr:        Try
                    msgVarTyp = ""
                    aktMsgId = 0
                    cAtt.setIndex(False, -1, "")
                    ' Array path: each pass writes one element with an index attribute, and the
                    ' attribute set carries the index and LBOUND.
                    If Not arrLbound = arrLen Then
                        'VarendeDeklaration if array ' 
                        cAtt.setIndex(True, arrIndex, c.name)
                        cAtt.add("LBOUND", arrLbound.ToString)
                        ' Registered only on the first pass and before the indexed name is pushed,
                        ' so array presets and excludes attach to the enclosing path rather than
                        ' to one element.
                        If arrIndex = arrLbound Then
                            For Each va As String In colIn
                                addOverwrite(cName.ToString, va)
                            Next
                            For Each va As String In colEx
                                addExclude(cName.ToString, va)
                            Next

                        End If

                        ' Pushes the indexed name, for example x[3], for this pass. It is popped
                        ' when the element is closed.
                        cName.add(c.name & "[" & arrIndex & "]")
                        ' Leaf element, with no members and no nested decoration: attributes and
                        ' value are written when it is inserted. Otherwise the element is opened
                        ' as a container and its children follow on the next lines.
                        If nlistSub.Count = 0 And decoName = "" Then
                            If flagInsVar Then
                                If c.name.StartsWith("STRING(") Then
                                    msgVarTyp = getTypeVal("STRING", dfVal, cAtt)
                                Else
                                    msgVarTyp = getTypeVal(dType, dfVal, cAtt)
                                End If
                                ' The record's own attributes are merged only when the type is an
                                ' elementary one, so unknown types keep just the type's
                                ' attributes.
                                If Not msgVarTyp = "" Then cAtt.add(c.AttrText)
                                insText = cAtt.ToString(cName.ToString)
                                If Not msgVarTyp = "" Then insText = insText & cAtt.getBase
                                If findProp = "MSG" Then
                                    ' Array elements take PRIOR from the record's attributes.
                                    insMsg(insText, dType, c.AttrText.item("PRIOR"))
                                End If
                            End If
                            If Not insText = "" Then
                                sB.Append("<" & c.name & " index=" & Chr(34) & arrIndex & Chr(34) & " " & insText & " >")
                            Else
                                sB.Append("<" & c.name & " index=" & Chr(34) & arrIndex & Chr(34) & ">")
                            End If
                        Else
                            cAtt.add(c.AttrText)
                            insText = cAtt.ToString(cName.ToString)
                            insText = insText & cAtt.getBase
                            If Not insText = "" Then
                                sB.AppendLine("<" & c.name & " index=" & Chr(34) & arrIndex & Chr(34) & " " & insText & " >")
                            Else
                                sB.AppendLine("<" & c.name & " index=" & Chr(34) & arrIndex & Chr(34) & ">")
                            End If
                        End If

                        ' Advances to the next index, which the loop check below compares with
                        ' arrLen.
                        arrIndex = arrIndex + 1
                    Else
                        ' Scalar path. A name starting with ARRAY produces no element of its own
                        ' here and is not closed below.
                        If Not c.name.StartsWith("ARRAY") Then
                            cName.add(c.name)
                            For Each va As String In colIn
                                addOverwrite(cName.ToString, va)
                            Next
                            For Each va As String In colEx
                                addExclude(cName.ToString, va)
                            Next

                            If nlistSub.Count = 0 And decoName = "" Then
                                If flagInsVar Then
                                    If c.name.StartsWith("STRING(") Then
                                        msgVarTyp = getTypeVal("STRING", dfVal, cAtt)
                                    Else

                                        msgVarTyp = getTypeVal(dType, dfVal, cAtt)

                                    End If

                                    If Not msgVarTyp = "" Then cAtt.add(c.AttrText)
                                    insText = cAtt.ToString(cName.ToString)
                                    If Not msgVarTyp = "" Then insText = insText & cAtt.getBase
                                    If findProp = "MSG" Then
                                        ' Scalars take PRIOR from the attributes collected for
                                        ' this type, which include the record's attributes for
                                        ' elementary types.
                                        insMsg(insText, dType, cAtt.item("PRIOR"))
                                    End If

                                End If
                                If Not insText = "" Then
                                    sB.Append("<" & c.name & " " & insText & " >")
                                Else
                                    sB.Append("<" & c.name & ">")
                                End If
                            Else
                                cAtt.add(c.AttrText)
                                insText = cAtt.ToString(cName.ToString)
                                insText = insText & cAtt.getBase
                                If Not insText = "" Then
                                    sB.AppendLine("<" & c.name & " " & insText & " >")
                                Else
                                    sB.AppendLine("<" & c.name & ">")
                                End If
                            End If

                        Else
                        End If


                    End If
                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar (insArr)! " & vbCrLf & ex.ToString)
                End Try
                Try
                    ' Each member gets the current insert decision as allVars and mergeElem as its
                    ' insert flag, so one inserted member makes this element be merged. Members
                    ' write into this call's sB, inside the element that is open.
                    For Each nSubs As XmlNode In nlistSub
                        If flagInsVar Then
                            insSubVars(nSubs, nSym, nTypes, sB, True, mergeElem, insAll, insNone)
                        Else
                            insSubVars(nSubs, nSym, nTypes, sB, False, mergeElem, insAll, insNone)
                        End If
                    Next
                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar SubItems ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    ' The type derives from another decorated type. A record named after this
                    ' type, carrying the attributes collected so far, is expanded by a recursive
                    ' call into the same sB, and an inserted result turns mergeElem on.
                    If Not decoName = "" Then
                        Dim decoClass As New clsTpyData
                        decoClass.name = RealNodeName
                        decoClass.type = dType
                        decoClass.Deco = decoName
                        decoClass.propDesc = propDesc
                        decoClass.AttrText = cAtt
                        decoClass.prop = propName
                        decoClass.tab = arrYesNo
                        insDecoVar(nSym, nTypes, decoClass, sB, mergeElem, insAll, insNone)
                    End If
                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
                End Try

                Try
                    showStatus("Scan Symbol: " & cName.ToString, False)
                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    ' Closes the element opened on this pass and pops its name. A non-BOOL message
                    ' writes its number, and anything else writes the type value, which is empty
                    ' for containers.
                    If Not c.name.StartsWith("ARRAY") Then
                        If aktMsgId > 0 Then
                            sB.Append(aktMsgId.ToString)
                            aktMsgId = 0
                        Else
                            sB.Append(msgVarTyp)
                        End If
                        sB.AppendLine("</" & c.name & ">")
                        cName.del()
                    End If
                    ' If nothing was inserted by the end of the first pass, arrIndex jumps past
                    ' the end, so a skipped array costs only one pass. Otherwise passes repeat
                    ' until arrIndex exceeds arrLen; LBound 0 with 3 Elements runs the passes for
                    ' 0, 1 and 2.
                    If Not arrLbound = arrLen Then
                        If Not mergeElem Then
                            arrIndex = arrLen + 1
                        End If
                        If Not arrIndex > arrLen Then GoTo loopArr
                    End If

                Catch ex As Exception
                    msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
                End Try
            Catch ex As Exception
                msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
            End Try
        Catch ex As Exception
            msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
        End Try
insertResult:
        Try
            ' Output is merged only when something was inserted, including through the WATCH table
            ' jump.
            If mergeElem Then
                flagIns = True
                ssb.Append(sB.ToString)
            End If
        Catch ex As Exception
            msgBoxComm("Error InsDecoVar ! " & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Emits one member (SubItem) of a type. A scalar member becomes one element with attributes
    ''' and value, and a member with a decorated type is expanded through insDecoVar. The decision
    ''' uses the DATATYPE and Desc rules of insDecoVar, with allVars carrying the parent's insert
    ''' decision as well. Output is appended to ssb only when something was inserted, and flagIns is
    ''' then set; flagIns is the caller's mergeElem. The function returns 1 on every path.
    ''' </summary>
    Public Function insSubVars(nS As XmlNode, nSym As XmlNode, nTypes As XmlNode, ByRef ssb As StringBuilder, allVars As Boolean, ByRef flagIns As Boolean, insAll As Boolean, insNone As Boolean) As Long
        Dim nVarName As XmlNode = Nothing  ' Contains the Name Of the symbol
        Dim nRealType As XmlNode = Nothing 'Contains the Type
        Dim nSub As XmlNode = Nothing
        Dim decoName As String = ""
        Dim arrLen As Integer
        Dim arrLbound As Integer = 0
        Dim insText As String = ""
        Dim cAtt As New clsAttributValues
        Dim propName As String = ""
        Dim propDesc As String = ""
        Dim flagInsVar As Boolean = False
        Dim flagIns1 As Boolean = False
        Dim dfVal As String = ""
        Dim sB As New StringBuilder
        Dim msgVarTyp As String = ""
        Dim colIn As New Microsoft.VisualBasic.Collection
        Dim colEx As New Microsoft.VisualBasic.Collection
        Dim arrYesNo As Boolean = False
        insSubVars = 1
        Try
            Try
                nVarName = nS.SelectSingleNode("Name")
                nRealType = nS.SelectSingleNode("Type")
            Catch ex As Exception

            End Try
            Try
                If Not nRealType Is Nothing Then
                    ' Members of type PVOID are skipped.
                    If nRealType.InnerText.ToUpper = "PVOID" Then
                        If flagDebug Then sBD.AppendLine("Pointer Found " & nVarName.InnerText)
                        Exit Function
                    End If
                End If
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
            End Try
            Try
                ' Members that are InOut parameters or pointers are skipped before their
                ' properties are read.
                Dim nFBInOut As XmlNode = nVarName.SelectSingleNode("@FbParameter")
                If Not nFBInOut Is Nothing Then
                    Dim Io As String = ""

                    Io = nFBInOut.InnerText
                    'Skipping user parts with InOut parameters. Missing Port access lib refernence
                    If Io = "InOut" Then
                        If flagDebug Then sBD.AppendLine("InOut Found " & nVarName.InnerText)
                        Exit Function
                    End If
                End If
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
            End Try
            Try
                If Not nRealType Is Nothing Then
                    Dim nfbPt As XmlNode = nRealType.SelectSingleNode("@Pointer")
                    If Not nfbPt Is Nothing Then
                        Dim Pt As String = ""
                        Pt = nfbPt.InnerText
                        If Pt = "1" Then
                            If flagDebug Then sBD.AppendLine("Pointer Found " & nVarName.InnerText)
                            Exit Function
                        End If
                    End If
                End If
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
            End Try

            Try
                ' A missing Type makes this throw. The error is reported and the member is treated
                ' as undecorated.
                Dim srDeco As XmlNode = nRealType.SelectSingleNode("@Decoration")
                If Not srDeco Is Nothing Then decoName = srDeco.InnerText
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
                decoName = ""
            End Try
            Try
                Try

                    ' Same property handling as in insDecoVar, except that DEFTEXT falls to the
                    ' general case and TABLEVIEW keeps its Desc with the attribute.
                    nSub = nS.SelectSingleNode("Properties")
                Catch ex As Exception

                End Try
                Try
                    propName = ""
                    If Not nSub Is Nothing Then
                        For Each nEach As XmlNode In nSub.ChildNodes
                            Try
                                Dim propName1 As String = nEach.SelectSingleNode("Name").InnerText
                                Select Case propName1.ToUpper.Trim
                                    Case "ITEMTYPE"
                                        Try
                                            Dim nditemType As String = nEach.SelectSingleNode("Value").InnerText
                                            Select Case nditemType.ToUpper
                                                Case "OUTPUT"
                                                    If flagDebug Then sBD.AppendLine("Output Found " & nVarName.InnerText)
                                                    Exit Function
                                                Case "INPUT"
                                                    If flagDebug Then sBD.AppendLine("Input Found " & nVarName.InnerText)
                                                    Exit Function
                                                Case "INOUT"
                                                    If flagDebug Then sBD.AppendLine("InOut Found " & nVarName.InnerText)
                                                    Exit Function
                                                Case Else
                                            End Select
                                        Catch ex As Exception
                                            Exit Function
                                        End Try
                                    Case "EXCLUDE"
                                        Try
                                            colEx.Add(nEach.SelectSingleNode("Value").InnerText)
                                        Catch ex As Exception

                                        End Try

                                    Case "PRESET"
                                        Try
                                            colIn.Add(nEach.SelectSingleNode("Value").InnerText)
                                        Catch ex As Exception

                                        End Try
                                    Case "PRESETDEF"
                                        Try
                                            setPresetDefs(nEach, colPresetDefs)
                                        Catch ex As Exception

                                        End Try
                                    Case "DATATYPE"
                                        If propName = "" Then
                                            Try
                                                propName = nEach.SelectSingleNode("Value").InnerText.ToUpper.Trim
                                            Catch ex As Exception
                                                propName = ""
                                            End Try
                                            If propName = findProp Then
                                                Try
                                                    Dim nDesc As XmlNode = nEach.SelectSingleNode("Desc")
                                                    If Not nDesc Is Nothing Then propDesc = nDesc.InnerText.Trim
                                                Catch ex As Exception
                                                    propDesc = ""
                                                End Try
                                                If flagWPropAtt Then
                                                    Try
                                                        cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText)
                                                    Catch ex As Exception

                                                    End Try

                                                End If
                                            Else
                                                propName = ""
                                            End If
                                        End If
                                    Case "TABLEVIEW"
                                        Dim att2 As String = ""
                                        Try
                                            Dim attDesc2 As XmlNode = nEach.SelectSingleNode("Desc")
                                            If Not attDesc2 Is Nothing Then att2 = attDesc2.InnerText.Trim
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            ' A TABLEVIEW value that does not convert to Boolean
                                            ' throws and is swallowed, so neither arrYesNo nor the
                                            ' attribute is set.
                                            arrYesNo = nEach.SelectSingleNode("Value").InnerText
                                            Try
                                                cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText, att2)
                                            Catch ex As Exception

                                            End Try

                                        Catch ex As Exception

                                        End Try

                                    Case "DEFVALUE"
                                        Try
                                            dfVal = System.Security.SecurityElement.Escape(nEach.SelectSingleNode("Value").InnerText)
                                        Catch ex As Exception

                                        End Try
                                    Case Else
                                        Dim att1 As String = ""
                                        Try
                                            Dim attDesc As XmlNode = nEach.SelectSingleNode("Desc")
                                            If Not attDesc Is Nothing Then att1 = attDesc.InnerText.Trim
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText, att1)
                                        Catch ex As Exception

                                        End Try

                                End Select
                            Catch ex As Exception
                                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
                End Try
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
            End Try
            Try
                If Not nRealType Is Nothing Then
                    ' STRING(n) members are handled as plain strings even when the type carries a
                    ' decoration.
                    If nRealType.InnerText.StartsWith("STRING(") Then decoName = ""
                End If
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
            End Try

            Try
                ' An array member is only measured here. A multi-dimensional one is skipped, and a
                ' one-dimensional one with more than one element is reported, then continues as a
                ' single element under its name.
                If nVarName.InnerText.StartsWith("ARRAY") Then
                    Dim nArrInfo As XmlNodeList = nVarName.ParentNode.SelectNodes("ArrayInfo")
                    If Not nArrInfo Is Nothing Then
                        If nArrInfo.Count > 1 Then
                            If flagArrayMsg Then msgBoxComm("InsSubVars Arrays like this [0..x,0..y] are not supported ! " & nVarName.InnerText)
                            Exit Function
                            'mehrere Arraybausteine [0..1][0..2]
                        Else

                            Dim nLBoundArr As XmlNode = nArrInfo(0).SelectSingleNode("LBound")
                            Dim nElemnts As XmlNode = nArrInfo(0).SelectSingleNode("Elements")
                            arrLbound = nLBoundArr.InnerText
                            arrLen = arrLbound + CLng(nElemnts.InnerText) - 1
                        End If
                    End If
                End If
            Catch ex As Exception
                msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
            End Try
            If Not arrLbound = arrLen Then msgBoxComm("Array not supported !" & nVarName.OuterXml)

            ' Same inclusion rule as in insDecoVar, with allVars from the parent also counting as
            ' a reason to include. For example, an empty Desc, a non-matching DATATYPE, allVars
            ' True and insNone False include the member.
            Select Case propDesc
                Case "0"
                    If propName = findProp Then
                        insAll = False
                        flagInsVar = False
                        allVars = False
                        insNone = True
                        If flagDebug Then sBD.AppendLine("Find Prop Insert All=0:   " & findProp)
                    End If
                Case "1"
                    If propName = findProp Then
                        insAll = True
                        flagInsVar = True
                        allVars = True
                        insNone = False
                        If flagDebug Then sBD.AppendLine("Find Prop Insert All=1   :" & findProp)
                    End If
                Case ""
                    If propName = findProp Then
                        flagInsVar = True
                        If flagDebug Then sBD.AppendLine("Find Prop :" & findProp)
                    End If

                    If allVars Then
                        flagInsVar = True
                        If flagDebug Then sBD.AppendLine("Find Prop allVars:" & findProp)
                    End If
                    If insAll Then
                        flagInsVar = True
                        If flagDebug Then sBD.AppendLine("Find Prop Insert All " & findProp)
                    End If
                    If insNone Then
                        flagInsVar = False
                        If flagDebug Then sBD.AppendLine("Find Prop Insert None " & findProp)
                    End If
                Case Else
            End Select
            ' An included member marks the caller's element for merging and passes insAll = True
            ' to a nested type, so everything below it is included unless insNone or a matching
            ' Desc "0" stops it.
            If flagInsVar Then
                flagIns1 = True
                flagIns = True
                insAll = True

                ' With flagWPropAtt, an included member carries the searched DATATYPE as an
                ' attribute even if it only inherited the decision.
                If flagWPropAtt Then cAtt.add("DATATYPE", findProp)
            End If

            ' Presets and excludes of a decorated member are registered under the current path
            ' plus the member name, because insDecoVar pushes that name only later.
            If Not decoName = "" Then
                Dim decoClass As New clsTpyData
                decoClass.name = nVarName.InnerText
                decoClass.type = nRealType.InnerText
                decoClass.Deco = decoName
                decoClass.propDesc = propDesc
                decoClass.AttrText = cAtt
                decoClass.tab = arrYesNo
                For Each va As String In colIn
                    addOverwrite(cName.ToString & "." & decoClass.name, va)
                Next
                For Each va As String In colEx
                    addExclude(cName.ToString & "." & decoClass.name, va)
                Next
                insDecoVar(nSym, nTypes, decoClass, sB, flagIns1, insAll, insNone)
            Else
                ' Scalar member that is included: its name is pushed, its presets and excludes are
                ' registered against it, and one element with its value is written.
                If flagInsVar Then

                    msgVarTyp = ""
                    aktMsgId = 0
                    flagIns1 = True
                    flagIns = True
                    ' The path must include the member before getTypeVal and insMsg run, because
                    ' both read it.
                    cName.add(nVarName.InnerText)
                    For Each va As String In colIn
                        addOverwrite(cName.ToString, va)
                    Next
                    For Each va As String In colEx
                        addExclude(cName.ToString, va)
                    Next


                    If Not nRealType Is Nothing Then

                        If nRealType.InnerText.StartsWith("STRING(") Then
                            msgVarTyp = getTypeVal("STRING", dfVal, cAtt)

                        Else
                            msgVarTyp = getTypeVal(nRealType.InnerText, dfVal, cAtt)
                        End If
                        insText = cAtt.ToString(cName.ToString)
                        If findProp = "MSG" Then
                            ' The message number and PRIOR bit come from this member's own
                            ' attributes.
                            insMsg(insText, nRealType.InnerText, cAtt.item("PRIOR"))
                        End If

                    Else
                        insText = cAtt.ToString(cName.ToString)
                    End If
                    If Not msgVarTyp = "" Then insText = insText
                    If Not insText = "" Then
                        sB.Append("<" & nVarName.InnerText & " " & insText & " >")
                    Else
                        sB.Append("<" & nVarName.InnerText & ">")
                    End If
                    ' A non-BOOL message writes its number as the element text, and any other
                    ' member writes its type value.
                    If aktMsgId > 0 Then
                        sB.Append(aktMsgId.ToString)
                        aktMsgId = 0
                    Else
                        sB.Append(msgVarTyp)
                    End If
                    sB.AppendLine("</" & nVarName.InnerText & ">")
                    cName.del()
                End If
            End If
        Catch ex As Exception
            msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
        End Try

        Try
            ' flagIns1 also becomes True when a nested decorated type inserted something, so that
            ' output is kept too.
            If flagIns1 Then
                flagIns = True
                ssb.Append(sB.ToString)
            End If
        Catch ex As Exception
            msgBoxComm("Error InsSubVars ! " & vbCrLf & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Maps a PLC elementary type name to the text written as the element value. When att is given,
    ''' it records the matching .NET TypeCode name as VARTYPE ("TIME" for TIME) and passes the value
    ''' to setTypeVal. Numeric types give "0", STRING gives a single space, and any other name,
    ''' including decorated types and STRING(n), gives "". The cName path must already name the
    ''' variable, because default overrides are looked up by it.
    ''' </summary>
    Public Function getTypeVal(type As String, defVal As String, ByRef att As clsAttributValues) As String
        Dim returnTypeVal As String = ""
        Try
            ' Type names are matched case-sensitively, so lower-case names fall to Case Else and
            ' give "".
            Select Case type

                Case "BOOL"
                    returnTypeVal = "0"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Boolean.ToString)
                    End If


                Case "INT"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Int16.ToString)
                    End If


                    returnTypeVal = "0"

                Case "UINT" 'Unsigned Integer (16-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt16.ToString)
                    End If

                    returnTypeVal = "0"
                Case "ULINT" 'Unsigned LongInteger (64-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt64.ToString)
                    End If

                    returnTypeVal = "0"
                Case "LINT" 'LongInteger (64-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Int64.ToString)
                    End If

                    returnTypeVal = "0"
                Case "WORD"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt16.ToString)
                    End If

                    returnTypeVal = "0"
                Case "DWORD"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt32.ToString)
                    End If

                    returnTypeVal = "0"

                Case "UWORD"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt16.ToString)
                    End If

                    returnTypeVal = "0"
                Case "UDWORD"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt32.ToString)
                    End If

                    returnTypeVal = "0"
                Case "DINT" 'Double Integer (32-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Int32.ToString)
                    End If

                    returnTypeVal = "0"
                Case "UDINT" 'Unsigned Double Integer (32-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.UInt32.ToString)
                    End If

                    returnTypeVal = "0"
                Case "USINT" '(8-Bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Byte.ToString)
                    End If

                    returnTypeVal = "0"
                Case "SINT" ' (8-Bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.SByte.ToString)
                    End If

                    returnTypeVal = "0"
                Case "BYTE"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Byte.ToString)
                    End If

                    returnTypeVal = "0"
                Case "LREAL" '(64-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Double.ToString)
                    End If

                    returnTypeVal = "0"
                Case "REAL" '(32-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Single.ToString)
                    End If

                    returnTypeVal = "0"
                Case "UBYTE" '(8-bit)
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.Byte.ToString)
                    End If

                    returnTypeVal = "0"
                Case "TIME"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", "TIME")
                    End If

                    returnTypeVal = "0"
                Case "STRING"
                    If Not att Is Nothing Then
                        att.add("VARTYPE", TypeCode.String.ToString)
                    End If

                    returnTypeVal = " "
                Case Else
            End Select
        Catch ex As Exception
            msgBoxComm("Error InsType " & vbCrLf & ex.ToString)
        End Try
        Try
            ' setTypeVal receives the plain type value, before any default or override is applied.
            If Not att Is Nothing Then att.setTypeVal(returnTypeVal)
        Catch ex As Exception

        End Try
        Try
            ' For numeric types, an override from colOverwDefVal for the upper-case path wins over
            ' the declared default. The result is used only when IsNumeric accepts it, so a
            ' default of "12" returns "12" and "abc" returns "0".
            If returnTypeVal = "0" Then
                If colOverwDefVal.Count > 0 Then
                    If colOverwDefVal.Contains(cName.ToString.ToUpper) Then
                        defVal = colOverwDefVal.Item(cName.ToString.ToUpper)
                    End If
                End If
                If Not defVal = "" Then
                    If IsNumeric(defVal) Then returnTypeVal = defVal
                End If
            Else
                If returnTypeVal = " " Then
                    If colOverwDefVal.Count > 0 Then
                        If colOverwDefVal.Contains(cName.ToString.ToUpper) Then
                            defVal = colOverwDefVal.Item(cName.ToString.ToUpper)
                        End If
                    End If
                    ' Strings use the override or the declared default as element text, escaped
                    ' for XML. An empty default keeps the single space.
                    If Not defVal = "" Then returnTypeVal = System.Security.SecurityElement.Escape(defVal)

                End If
            End If
        Catch ex As Exception

        End Try
        ' Unknown types keep "", which callers take to mean no value and no merged attributes.
        getTypeVal = returnTypeVal
    End Function
    ''' <summary>
    ''' Registers one message variable in an MSG run. It appends MSGID, and optionally PLCVarName,
    ''' to the attribute text passed ByRef. For BOOL it adds a structured-text check to sBM that,
    ''' while the variable is TRUE and slots remain, stores the message number in the next slot and
    ''' ORs the priority bit into the mask. For other types it only leaves the number in aktMsgId
    ''' and sets flagWriteMsgId.
    ''' </summary>
    Public Sub insMsg(ByRef att As String, vartype As String, Optional sPrior As String = "")
        Try
            Dim attMsg As String = ""
            ' Priority defaults to 31, and larger values are capped at 31. Val reads the leading
            ' number of PRIOR, so "3" gives 1 << 3 = 8, written as 2#1000, while 31 gives 1 << 31,
            ' whose two's-complement form is 2#1 followed by 31 zeros.
            Dim attprio As Integer = 31
            Try
                If Not sPrior = "" Then attprio = Val(sPrior)
            Catch ex As Exception
                attprio = 31
            End Try
            If attprio > 31 Then
                attprio = 31
            End If
            ' The attribute carries the same number that the BOOL check stores, so both sides
            ' refer to the same message.
            att = att & " MSGID=" & Chr(34) & msgid & Chr(34)
            If flagWPLCVarName Then
                att = att & " PLCVarName=" & Chr(34) & cName.ToString & Chr(34)
            End If

            ' The check refers to the variable by the current cName path and returns from the
            ' program once collect_msg_max_msg slots are used.
            If vartype = "BOOL" Then
                ' build attribute 
                attMsg = "IF " & cName.ToString & " = TRUE THEN" & vbCrLf & _
                         "   IF collect_msg_cur_index < collect_msg_max_msg THEN" & vbCrLf & _
                         "      collect_msg_current_array[collect_msg_cur_index] := " & msgid.ToString & "; collect_msg_cur_index := collect_msg_cur_index + 1; collect_msg_current_prior := collect_msg_current_prior OR 2#" & Convert.ToString(1 << attprio, 2) & ";" & vbCrLf & _
                         "   ELSE       RETURN;" & vbCrLf & _
                         "   END_IF;" & vbCrLf & _
                         "END_IF;" & vbCrLf
                sBM.AppendLine(attMsg)
            Else
                ' no complete solution
                aktMsgId = msgid
                ' Recorded so that loadTpy can refuse to write a task when BOOL and non-BOOL
                ' messages are mixed.
                flagWriteMsgId = True
            End If
            ' The number advances for every message, BOOL or not.
            msgid = msgid + 1
        Catch ex As Exception
            msgBoxComm("Error InsMsg " & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads every child of the Symbols node into a clsTpyData record and keeps those that carry
    ''' findProp or have a decorated type. A new collection replaces colSym through the ByRef
    ''' parameter, and hasPropertys is set when a symbol matches findProp. Matching symbols that are
    ''' neither pointers nor I/O items become roots in colRoot. EXCLUDE and PRESET entries are
    ''' registered along the way, and array symbols are reported and skipped.
    ''' </summary>
    Friend Sub addSymbols(nSymbols As XmlNode, ByRef colSym As Collection, findProp As String, ByRef hasPropertys As Boolean, flagWPropAtt As Boolean)
        Dim order As String
        Try
            colSym = New Collection
            For Each nSym As XmlNode In nSymbols.ChildNodes
                Dim decoName As XmlNode = Nothing
                Dim varName As XmlNode = Nothing
                Dim props As XmlNode = Nothing
                Dim cls As New clsTpyData
                ' Non-zero marks a symbol that must not become a root. It is set from
                ' Type/@Pointer or by an ITEMTYPE of Output, Input or InOut.
                Dim pointer As Short = 0
                Try
                    ' A missing Name or Type throws here. The error is shown and the record
                    ' continues with what was read, while later steps catch their own failures.
                    varName = nSym.SelectSingleNode("Name")
                    decoName = nSym.SelectSingleNode("Type")
                    cls.name = varName.InnerText
                    cls.type = decoName.InnerText
                Catch ex As Exception
                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    Dim fbPt As XmlNode = decoName.SelectSingleNode("@Pointer")  ' Pointer
                    If Not fbPt Is Nothing Then pointer = fbPt.InnerText
                Catch ex As Exception
                    pointer = 0
                End Try
                Try
                    props = nSym.SelectSingleNode("Properties")
                    Try

                        Dim cAtt As New clsAttributValues
                        cls.prop = ""
                        If Not props Is Nothing Then
                            For Each nEach As XmlNode In props.ChildNodes
                                Try
                                    Dim propName As String = nEach.SelectSingleNode("Name").InnerText
                                    Select Case propName.ToUpper.Trim

                                        Case "ITEMTYPE"
                                            'Beschaltbar
                                            Try
                                                Dim ditemType As String = nEach.SelectSingleNode("Value").InnerText
                                                Select Case ditemType.ToUpper
                                                    Case "OUTPUT"
                                                        pointer = 1
                                                    Case "INPUT"
                                                        pointer = 1
                                                    Case "INOUT"
                                                        pointer = 1
                                                    Case Else

                                                End Select
                                            Catch ex As Exception

                                            End Try
                                        Case "EXCLUDE"
                                            Try
                                                Dim att As String = nEach.SelectSingleNode("Value").InnerText
                                                ' The leading dot of a global name is removed, so
                                                ' ".x" registers its excludes under "x".
                                                If cls.name.StartsWith(".") Then
                                                    addExclude(cls.name.Substring(1), att)
                                                Else
                                                    addExclude(cls.name, att)
                                                End If
                                            Catch ex As Exception

                                            End Try

                                        Case "PRESET"
                                            Try
                                                Dim colAtt As String = nEach.SelectSingleNode("Value").InnerText
                                                ' Presets on array symbols are ignored.
                                                If Not cls.type.StartsWith("ARRAY") Then
                                                    If cls.name.StartsWith(".") Then
                                                        addOverwrite(cls.name.Substring(1), colAtt)
                                                    Else
                                                        addOverwrite(cls.name, colAtt)
                                                    End If
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        Case "PRESETDEF"
                                            Try
                                                setPresetDefs(nEach, colPresetDefs)
                                            Catch ex As Exception

                                            End Try

                                        Case "DATATYPE"
                                            ' DATATYPE entries are checked until one matches
                                            ' findProp. A non-matching value is cleared, so
                                            ' cls.prop ends up either findProp or empty.
                                            If cls.prop = "" Then
                                                Try
                                                    cls.prop = nEach.SelectSingleNode("Value").InnerText.ToUpper.Trim
                                                Catch ex As Exception
                                                    cls.prop = ""
                                                End Try
                                                If cls.prop = findProp Then
                                                    Try
                                                        Dim nDesc As XmlNode = nEach.SelectSingleNode("Desc")
                                                        If Not nDesc Is Nothing Then cls.propDesc = nDesc.InnerText.Trim
                                                    Catch ex As Exception
                                                        cls.propDesc = ""
                                                    End Try
                                                    If flagWPropAtt Then
                                                        Try
                                                            cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText)
                                                        Catch ex As Exception

                                                        End Try

                                                    End If
                                                Else
                                                    cls.prop = ""
                                                End If
                                            End If

                                        Case "TABLEVIEW"
                                            Dim aAtt As String = ""
                                            Try
                                                Dim aDesc As XmlNode = nEach.SelectSingleNode("Desc")
                                                If Not aDesc Is Nothing Then aAtt = aDesc.InnerText.Trim
                                            Catch ex As Exception

                                            End Try

                                            Try
                                                ' The TABLEVIEW text is converted to Boolean for
                                                ' cls.tab. A text that does not convert skips both
                                                ' the flag and the attribute.
                                                cls.tab = nEach.SelectSingleNode("Value").InnerText
                                                Try
                                                    cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText, aAtt)
                                                Catch ex As Exception

                                                End Try
                                            Catch ex As Exception

                                            End Try
                                        Case "DEFVALUE"
                                            Try
                                                cls.defValue = System.Security.SecurityElement.Escape(nEach.SelectSingleNode("Value").InnerText)
                                            Catch ex As Exception

                                            End Try
                                        Case "ORDER"
                                            Try
                                                ' ORDER is converted to the record's order, which
                                                ' the sort step uses. A value that does not convert
                                                ' is ignored.
                                                cls.order = nEach.SelectSingleNode("Value").InnerText
                                            Catch ex As Exception

                                            End Try

                                        Case Else
                                            Dim att1 As String = ""
                                            Try
                                                Dim att1Desc As XmlNode = nEach.SelectSingleNode("Desc")
                                                If Not att1Desc Is Nothing Then att1 = att1Desc.InnerText.Trim
                                            Catch ex As Exception

                                            End Try

                                            Try
                                                cAtt.add(nEach.SelectSingleNode("Name").InnerText, nEach.SelectSingleNode("Value").InnerText, att1)
                                            Catch ex As Exception

                                            End Try

                                    End Select
                                Catch ex As Exception
                                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                                End Try
                            Next
                        End If
                        cls.AttrText = cAtt
                    Catch ex As Exception
                        msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                    End Try
                Catch ex As Exception
                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                End Try

                Try
                    order = ""
                    ' The decoration comes from the Type element. STRING(n) types are not treated
                    ' as decorated.
                    Dim ord1 As XmlNode = decoName.SelectSingleNode("@Decoration")
                    If Not ord1 Is Nothing Then order = ord1.Value
                Catch ex As Exception
                    order = ""
                End Try
                Try

                    If Not order = "" Then
                        If cls.type.StartsWith("STRING(") Then
                            order = ""
                        Else
                            cls.Deco = order
                        End If
                    Else
                    End If
                Catch ex As Exception
                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    ' Matching symbols jump straight to the array check and are kept. Other
                    ' symbols without a decoration are dropped here.
                    If cls.prop = findProp Then
                        hasPropertys = True
                        GoTo conti
                    Else
                        If order = "" Then Continue For
                    End If

                Catch ex As Exception
                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                End Try
conti:
                Try
                    Try
                        ' Symbols whose name starts with ARRAY and that have ArrayInfo are
                        ' measured, reported and not kept.
                        If varName.InnerText.StartsWith("ARRAY") Then
                            Dim arrNode As XmlNode = varName.ParentNode.SelectSingleNode("ArrayInfo")
                            If Not arrNode Is Nothing Then
                                Dim nLBoundArr As XmlNode = arrNode.SelectSingleNode("LBound")
                                Dim nElemnts As XmlNode = arrNode.SelectSingleNode("Elements")
                                cls.isArray = True
                                cls.lBound = nLBoundArr.InnerText
                                cls.uBound = cls.lBound + CLng(nElemnts.InnerText) - 1
                                msgBoxComm("Array's in Symbols are not supported !" & cls.name)
                                Continue For
                            End If

                        End If
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                End Try
                Try
                    'add Symbol
                    If Not cls.prop = "" Or Not order = "" Then 'features
                        colSym.Add(cls)
                        If cls.prop = findProp Then
                            ' Only matching symbols that are not pointers or I/O items become
                            ' roots. colRoot keys by name, so a repeated name is added once.
                            If pointer = 0 Then
                                If Not colRoot.Contains(cls.name) Then
                                    If flagDebug Then sBD.AppendLine(" Prop Rootbase: " & cls.name)
                                    colRoot.Add(cls.name, cls.name)

                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
                End Try
            Next

        Catch ex As Exception
            msgBoxComm("Error addSymbols ! " & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the Program element for name under nProgs and copies its properties into c. The
    ''' matching DATATYPE goes to prop and propDesc, DEFVALUE is escaped into defValue, ORDER goes
    ''' to order, PRESETDEF goes to colPresetDefs, and the rest, including DEFTEXT without its Desc,
    ''' goes into a new attribute set assigned to c.AttrText. When no program is found, c is left
    ''' without these values.
    ''' </summary>
    Friend Sub getProgProps(nProgs As XmlNode, ByRef c As clsTpyData, name As String, flagWPropAtt As Boolean)
        Dim pName As String = ""
        Dim nP As XmlNode = Nothing
        Dim cAtt As New clsAttributValues
        Try
            ' An exact match by XPath is tried first. A name containing a quote, or a missing
            ' Programs node, makes this throw, which is silent for TwinCAT 3 and reported
            ' otherwise.
            nP = nProgs.SelectSingleNode("Program[Name='" & name & "']")
        Catch ex As Exception

            Try
                If cTypParser.TwinCATVersion = 3 Then
                    Exit Sub
                End If
            Catch ex1 As Exception

            End Try
            msgBoxComm("Programmbaustein:" & name & " nicht gefunden !" & vbCrLf & ex.ToString)
            Exit Sub
        End Try
        Try
            If nP Is Nothing Then
                Dim s As String = name.ToUpper
                ' Fallback: a case-insensitive comparison with each child's Name. The first match
                ' is taken.
                For Each nP1 As XmlNode In nProgs
                    Try

                        If s = nP1.SelectSingleNode("Name").InnerText.ToUpper Then
                            nP = nP1
                            ' The jump leaves the loop with nP set and continues with reading the
                            ' properties.
                            GoTo nP1gef
                        End If
                    Catch ex As Exception
                        msgBoxComm("Error Programmbaustein:" & name & " nicht gefunden !" & vbCrLf & ex.ToString)
                    End Try
                Next
                msgBoxComm("Programmbaustein:" & name & " nicht gefunden !")
                Exit Sub
            End If

        Catch ex As Exception
            msgBoxComm("Programmbaustein:" & name & " nicht gefunden !" & vbCrLf & ex.ToString)
            Exit Sub
        End Try
nP1gef:
        Try
            c.prop = ""
            ' c.prop is cleared first, so a program without a matching DATATYPE ends with an empty
            ' prop.
            Dim nList As XmlNodeList = nP.SelectNodes("Properties/Property")
            If Not nList Is Nothing Then
                For Each nP1 As XmlNode In nList
                    Dim nName As XmlNode = nP1.SelectSingleNode("Name")
                    Try
                        pName = nName.InnerText
                        Select Case pName.ToUpper.Trim
                            Case "PRESETDEF"
                                Try
                                    setPresetDefs(nP1, colPresetDefs)
                                Catch ex As Exception

                                End Try

                            Case "DATATYPE"
                                ' As for symbols, DATATYPE entries are checked until one matches
                                ' findProp.
                                If c.prop = "" Then
                                    Try
                                        c.prop = nP1.SelectSingleNode("Value").InnerText.ToUpper.Trim
                                    Catch ex As Exception
                                        c.prop = ""
                                    End Try

                                    If c.prop = findProp Then
                                        Try
                                            Dim nDesc As XmlNode = nP1.SelectSingleNode("Desc")
                                            If Not nDesc Is Nothing Then c.propDesc = nDesc.InnerText.Trim
                                        Catch ex As Exception

                                        End Try
                                        If flagWPropAtt Then
                                            Try
                                                cAtt.add(nP1.SelectSingleNode("Name").InnerText, nP1.SelectSingleNode("Value").InnerText)
                                            Catch ex As Exception

                                            End Try

                                        End If
                                    Else
                                        c.prop = ""
                                    End If
                                End If

                            Case "DEFVALUE"
                                Try

                                    c.defValue = System.Security.SecurityElement.Escape(nP1.SelectSingleNode("Value").InnerText)
                                Catch ex As Exception

                                End Try
                            Case "ORDER"
                                Try
                                    ' A non-numeric ORDER is ignored and leaves c.order unchanged.
                                    c.order = nP1.SelectSingleNode("Value").InnerText
                                Catch ex As Exception

                                End Try
                            Case "DEFTEXT"
                                Try
                                    cAtt.add(nP1.SelectSingleNode("Name").InnerText, nP1.SelectSingleNode("Value").InnerText)
                                Catch ex As Exception

                                End Try
                            Case Else
                                Dim att As String = ""
                                Try
                                    Dim att1 As XmlNode = nP1.SelectSingleNode("Desc")
                                    If Not att1 Is Nothing Then att = att1.InnerText.Trim
                                Catch ex As Exception

                                End Try

                                Try
                                    cAtt.add(nP1.SelectSingleNode("Name").InnerText, nP1.SelectSingleNode("Value").InnerText, att)
                                Catch ex As Exception

                                End Try

                        End Select
                    Catch ex As Exception

                    End Try
                Next

            End If

        Catch ex As Exception
            msgBoxComm(ex.ToString)
        End Try
        Try
            ' The attribute set is assigned even when it is empty, replacing what c carried
            ' before.
            c.AttrText = cAtt
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Registers each "#"-separated name in excl as an excluded path under vName. For example,
    ''' vName "MAIN.fb" and excl "a#b" store "MAIN.fb.a" and "MAIN.fb.b", keyed by their upper-case
    ''' form. An empty list does nothing.
    ''' </summary>
    Private Sub addExclude(vName As String, excl As String)
        Dim exclude() As String
        If excl = "" Then Exit Sub
        Try
            exclude = Split(excl, "#")
            For Each c As String In exclude
                If Not c = "" Then
                    c = c.Trim
                    c = vName.ToString & "." & c
                    If flagDebug Then sBD.AppendLine("Exclude: " & c)
                    ' A path that is already present makes Add throw. The error is swallowed and
                    ' the loop ends, so the later names in the same list are not added.
                    colExcl.Add(c, c.ToUpper)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Parses PRESET text, with one directive per CRLF-separated line in the form
    ''' target#attribute#value; parts beyond the third are ignored. A DEFVALUE directive stores a
    ''' default override for the target path, and any other attribute is added to the target's
    ''' override attribute set. Targets are prefixed with vName and upper-cased.
    ''' </summary>
    Private Sub addOverwrite(vName As String, overw As String)
        Dim prior() As String
        Dim tok() As String
        If overw = "" Then Exit Sub
        Try

            tok = Split(overw, vbCrLf)
            For Each s As String In tok
                prior = s.Split("#")
                ' Lines with fewer than three parts are skipped silently.
                If prior.GetUpperBound(0) < 2 Then
                    'if defText exist only look for defvalue
                    Continue For
                End If
                ' A line with an empty target is ignored. An empty attribute or value is reported
                ' and the line is skipped.
                If Not prior(0) = "" Then
                    'insert Symbol & misc
                    If prior(1) = "" Or prior(2) = "" Then
                        msgBoxComm("Invalid Syntax in Preset Sequenz found! See Variable:" & vName & " Sequenz:" & s)
                        Continue For
                    End If
                    prior(0) = prior(0).Trim
                    prior(1) = prior(1).Trim
                    prior(2) = prior(2).Trim
                    If prior(1) = "DEFVALUE" Then
                        Dim sq As String = prior(0).ToUpper
                        ' With an empty vName the target is used alone. For example, vName
                        ' "MAIN.fb" and line "x#DEFVALUE#5" store "5" under "MAIN.FB.X", which
                        ' getTypeVal finds when the upper-cased current path equals that key.
                        If Not vName = "" Then sq = (vName & "." & sq).ToUpper
                        If flagDebug Then sBD.AppendLine("Overwrite: " & sq & " Value:" & prior(2))
                        Try
                            ' The first default stored for a path is kept, and later ones for the
                            ' same path are ignored.
                            If Not colOverwDefVal.Contains(sq) Then
                                colOverwDefVal.Add(prior(2), sq)
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        Dim sq As String = prior(0).ToUpper
                        If Not vName = "" Then sq = (vName & "." & sq).ToUpper
                        If flagDebug Then sBD.AppendLine("Overwrite: " & sq & " Value:" & prior(2))
                        Try
                            ' An existing entry gets the attribute added and is then removed and
                            ' re-added under the same key. The same object stays in the collection
                            ' and is moved to its end.
                            If colOverwAtt.Contains(sq) Then
                                'found Variable check if attribute exist
                                Dim c As clsAttributValues = colOverwAtt.Item(sq)
                                c.add(prior(1), prior(2), , vName)
                                colOverwAtt.Remove(sq)
                                colOverwAtt.Add(c, sq)
                            Else
                                Dim c As New clsAttributValues
                                c.add(prior(1), prior(2), , vName)
                                colOverwAtt.Add(c, sq)
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
