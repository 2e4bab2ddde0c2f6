' Turns PLC connection settings into XML and registers the connections and COM components the
' program needs at runtime. getPlcVarName pulls a variable name and field out of a connection
' string. initPLCConn stores matching opening and closing XML wrappers in a table's
' ExtendedProperties. connectPLCError walks the shared colData collection and hands each
' error-region table's rows to the shared cAdsError object, after setting cErrorList's language
' from aktLanguage. regOCX copies runtime files into the system path and registers them with
' regsvr32, and calls regVB6OCX on several of its exit paths and at its end.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Web.HttpUtility

Partial Module modConnBuilder

    ''' <summary>
    ''' Always returns 1, because ret is never changed. Errors are only logged. For a dotted name
    ''' the leading dot marks the global scope. For example ".MAIN" gives the start
    ''' "&lt;dataentry&gt;&lt;.Global&gt;&lt;MAIN&gt;" and the end
    ''' "&lt;/MAIN&gt;&lt;/.Global&gt;&lt;/dataentry&gt;". An empty name gives just
    ''' "&lt;dataentry&gt;" and "&lt;/dataentry&gt;".
    ''' </summary>
    Friend Function initPLCConn(ByVal c As clsConn, ByVal PLCVarName As String) As Integer
        Dim ret As Integer
        Dim dt As DataTable
        Dim xmlTag As String, varName As String
        Dim isGlobal As Boolean = False

        ret = 1

        Try
            dt = c.DbDataSet.Tables(c.DBtable)
            varName = PLCVarName
            ' The empty check must come first, because Substring(0, 1) throws on an empty string.
            ' In VB, Nothing compares equal to "", so a Nothing name is skipped here too and gets
            ' no variable tag.
            If PLCVarName <> "" Then
                If PLCVarName.Substring(0, 1) = "." Then
                    isGlobal = True
                    varName = PLCVarName.Substring(1)
                End If
            End If

            ' Opening tags are built outermost first: dataentry, then the optional .Global, then
            ' the variable.
            xmlTag = "<dataentry>"
            If isGlobal Then
                xmlTag &= "<.Global>"
            End If
            If varName <> "" Then
                xmlTag = xmlTag & "<" & varName & ">"
            End If
            dt.ExtendedProperties("XMLStart") = xmlTag

            ' Closing tags are added in the reverse order of the opening ones, so the start and
            ' end wrappers nest correctly around the data.
            xmlTag = ""
            If varName <> "" Then
                xmlTag = xmlTag & "</" & varName & ">"
            End If
            If isGlobal Then
                xmlTag &= "</.Global>"
            End If
            xmlTag &= "</dataentry>"

            dt.ExtendedProperties("XMLEnd") = xmlTag

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Returns 1 when the file was written and 0 when an error occurred.
    ''' </summary>
    Friend Function saveTableAsXml(ByVal ds As DataSet, ByVal table As String, ByVal fName As String) As Long
        ' The table must have a column named "index", or the assignment throws and 0 is returned
        ' without any message.
        Dim ret As Long
        Dim dr As DataRow
        Dim i As Integer
        Dim k As DataColumn

        ret = 1

        Try
            i = 0
            ' With exactly one primary-key column, each row's index becomes that key as text, so
            ' keys 5 and 7 give "5" and "7". With no key or a composite key, rows are numbered 0,
            ' 1, 2 in row order.
            If ds.Tables(table).PrimaryKey.Count() = 1 Then
                k = ds.Tables(table).PrimaryKey(0)
                For Each dr In ds.Tables(table).Rows
                    dr.Item("index") = dr.Item(k.ColumnName).ToString
                    i = i + 1
                Next
            Else
                For Each dr In ds.Tables(table).Rows
                    dr.Item("index") = i
                    i = i + 1
                Next
            End If
            ' WriteXml writes the whole DataSet, every table in it and not only the one that was
            ' indexed, and overwrites fName.
            ds.WriteXml(fName)

        Catch ex As Exception
            ret = 0
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Returns the Name attribute of a PLCVar element and puts its Field attribute into the ByRef
    ''' field. On any failure, or when there is no PLCVar, it returns connStr unchanged and leaves
    ''' field as it was.
    ''' </summary>
    Friend Function getPlcVarName(ByVal connStr As String, Optional ByRef field As String = "") As String
        Dim ret As String

        ' connStr is the fallback result, so a plain variable name that fails to parse as XML
        ' comes back as is.
        ret = connStr

        Try
            Dim xmlDoc As Xml.XmlDocument
            Dim xmlStr As String

            xmlStr = connStr

            ' A bare fragment such as <PLCVar Name="x" Field="f"/> is wrapped in a PLCConn root.
            ' The check is a plain substring search, so text containing "PLCConn" anywhere is
            ' loaded unwrapped.
            If InStr(xmlStr, "PLCConn") = 0 Then
                xmlStr = "<PLCConn>" & xmlStr & "</PLCConn>"
            End If

            xmlDoc = New Xml.XmlDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities named in the
            ' string.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(xmlStr)

            Dim plchead As Xml.XmlNode 'header of PLCcon
            Dim plcr As Xml.XmlNode ' data,
            Dim tmp As String

            ' The path selects only a root element named PLCConn. If the root has another name,
            ' plchead is Nothing, the next call throws, and connStr is returned.
            plchead = xmlDoc.SelectSingleNode("PLCConn")
            plcr = plchead.SelectSingleNode("PLCVar")
            If plcr IsNot Nothing Then
                ret = plcr.Attributes("Name").Value
                ' ret is assigned before this line. If the Field attribute is missing, this throws
                ' after the Name was taken, so the name is returned but field keeps its old value.
                tmp = plcr.Attributes("Field").Value
                field = tmp
            End If

        Catch ex As Exception

        End Try

        Return ret

    End Function


    ''' <summary>
    ''' Returns 1, or 0 when an entry could not be connected. Clearing and the language update each have their own Try, so a failure
    ''' there still lets the connections be built.
    ''' </summary>
    Friend Function connectPLCError() As Long
        ' ret starts at 1 and only an exception on a single entry sets it to 0. An entry skipped
        ' because of a nonzero getPLCVars result or a missing primary key leaves it at 1.
        Dim ret As Long
        Dim c As clsConn
        Dim plcVar As String
        Dim i As Long

        ret = 1

        Try
            cAdsError.Clear()
        Catch ex As Exception

        End Try

        Try
            If cErrorList IsNot Nothing Then
                ' The language must be set before the connections are added; a failure is ignored.
                cErrorList.errorLangID = aktLanguage
            End If

        Catch ex As Exception

        End Try

        ' Each entry has its own Try: an exception on one entry skips only that entry.
        ' colData must hold only clsConn items.
        Try
            For Each c In colData
                Try
                If c.region = clsConnBuilder.enumRegion.SPSFehler Then
                    ' getPLCVars fills the entry's PLC variable settings. Any result other than 0
                    ' skips the entry without changing ret.
                    i = cConnData.getPLCVars(c)

                    If i = 0 Then
                        plcVar = c.plcVar
                        ' Message-task entries ignore plcVar. They always use the fixed PLC
                        ' variable ".collect_msg_current_array" as a Uint32 array, keyed by the
                        ' file name plus "#~MSG~". Other entries use their own variable and field
                        ' as a Bool array, keyed by file name plus "#" plus table name.
                        If c.msgTask Then
                            cAdsError.addErrConnect(".collect_msg_current_array", "", c.FileName & "#~MSG~", c.DbDataSet.Tables(c.DBtable).Rows, c.FileName & "#~MSG~", c.minKeyVal, c.maxKeyVal, clsConnBuilder.enumRegion.SPSFehler.ToString, clsAdsConnData.enumAdsConvertType.Uint32Array)

                        Else

                            If plcVar <> "" AndAlso plcVar <> "" Then
                                ' A Bool-array connection needs a primary key on the table.
                                ' Without one the user is told and the entry is skipped.
                                If c.DbDataSet.Tables(c.DBtable).PrimaryKey.Count > 0 Then

                                    cAdsError.addErrConnect(plcVar, c.plcField, c.FileName & "#" & c.DBtable, c.DbDataSet.Tables(c.DBtable).Rows, c.FileName & "#" & c.DBtable, c.minKeyVal, c.maxKeyVal, clsConnBuilder.enumRegion.SPSFehler.ToString, clsAdsConnData.enumAdsConvertType.BoolArray)
                                Else

                                    cLog.msgBoxComm("PrimaryKey not set !" & vbNewLine & "Table: " & c.DBtable & vbNewLine & " File:" & c.FileName)
                                End If
                            End If
                        End If
                    End If
                End If
                Catch ex As Exception
                    ' Sets ret to 0 but keeps looping, so the remaining entries are still
                    ' connected.
                    ret = 0
                End Try
            Next
        Catch ex As Exception

        End Try

        Return ret

    End Function


    ''' <summary>
    ''' Counts the tables that are not made of a single hidden column. For example, a table with 3
    ''' columns, one with 1 hidden column and one with 0 columns give 2, since a column-less table
    ''' takes the Else branch and counts.
    ''' </summary>
    Friend Function getTableCount(ByVal ds As DataSet) As Integer

        Dim dt As DataTable
        Dim ret As Integer = 0

        For Each dt In ds.Tables

            Try
                If dt.Columns.Count = 1 Then
                    If dt.Columns(0).ColumnMapping = MappingType.Hidden Then
                        'hidden
                    Else
                        ret += 1
                    End If
                Else
                    ret += 1
                End If
            Catch ex As Exception

            End Try
        Next

        Return ret

    End Function

    ''' <summary>
    ''' If the COM ProgID can already be created, the component counts as registered and the sub
    ''' exits. Otherwise the dll is copied into the system path and registered.
    ''' </summary>
    Friend Sub regDsoFile()

        Try
            Dim fName As String
            Dim fName2 As String
            Dim systempath As String

            Try
                Dim doc = CreateObject("DSOFile.OleDocumentProperties")
                ' Only whether creation succeeded matters, so the object is released at once.
                doc = Nothing
                Exit Sub
            Catch ex As Exception

            End Try

            systempath = modPublic.systemPath

            fName = systempath & "\dsofile.dll"

            ' The copy and register happen only when the dll is missing from the system path. If
            ' it is there but creation failed, nothing more is done.
            If Not IO.File.Exists(fName) Then
                msgboxEx("Component missing ! " & fName)
                fName = Application.StartupPath
                fName &= "\dsofile.dll"
                If IO.File.Exists(fName) Then
                    fName = Application.StartupPath
                    fName &= "\dsofile.dll"
                    fName2 = systempath & "\dsofile.dll"
                    IO.File.Copy(fName, fName2, True)
                    fName = systempath & "\regsvr32.exe"
                    ' Shell with Wait True blocks until regsvr32 ends, so the sub returns only
                    ' after registration.
                    Shell(fName & " " & fName2, vbNormalFocus, True)

                Else
                    fName = Application.StartupPath
                    fName &= "\dll\dsofile.dll"
                    If IO.File.Exists(fName) Then
                        fName = Application.StartupPath
                        fName &= "\dll\dsofile.dll"
                        fName2 = systempath & "\dsofile.dll"
                        IO.File.Copy(fName, fName2, True)
                        fName = systempath & "\regsvr32.exe"
                        Shell(fName & " " & fName2, vbNormalFocus, True)
                    Else

                    End If

                End If

            End If

        Catch ex As Exception
            msgboxEx(ex)
        End Try

    End Sub

    ' if force = false: will register if not files are missing in the systempath (c:\windows\system32..)
    Friend Sub regOCX(Optional ByVal force As Boolean = False)

        ' The steps run in a fixed order, each in its own Try: copy extract.exe, unpack the cab,
        ' check the vb6 folder, install the runtime, copy helper tools, then register type
        ' libraries, dlls and ocx files, run the setup and regVB6OCX.
        Dim fName As String
        Dim fName2 As String
        Dim systempath As String

        Try
            If force Then 'extract does only work if in the "leagacy" \windows\system32 directory
                fName = "\extract.exe"
                systempath = modPublic.systemPath

                fName2 = systempath & fName
                If Not IO.File.Exists(fName2) Then
                    systempath = Application.StartupPath
                    systempath &= "\dll\vb6\" & fName

                    If IO.File.Exists(systempath) Then
                        Try
                            IO.File.Copy(systempath, fName2, True)
                        Catch ex As Exception

                        End Try

                    Else
                        systempath = Application.StartupPath
                        systempath &= fName
                        If IO.File.Exists(systempath) Then
                            Try
                                IO.File.Copy(systempath, fName2, True)
                            Catch ex As Exception

                            End Try

                        Else

                        End If

                    End If


                End If

            End If


        Catch ex As Exception

        End Try

        ' Only a forced run unpacks PreInstallation.cab. The target folder StartupPath\dll\vb6 is
        ' created level by level so the extraction has somewhere to write.
        Try
            If force Then
                fName = Application.StartupPath & "\PreInstallation.cab"
                If IO.File.Exists(fName) Then
                    systempath = Application.StartupPath & "\dll"
                    If Not IO.Directory.Exists(systempath) Then
                        IO.Directory.CreateDirectory(systempath)
                    End If
                    systempath &= "\vb6"
                    If Not IO.Directory.Exists(systempath) Then
                        IO.Directory.CreateDirectory(systempath)
                    End If
                    modExtract.ExtractCABFile(fName, systempath)
                End If
            End If

        Catch ex As Exception
            modPublic.msgboxEx("Error extract PreInstallation:" & vbNewLine & ex.ToString)
        End Try

        Try
            Dim vb6Path As String = Application.StartupPath & "\dll\vb6"
            ' Without the vb6 folder there is nothing to copy or register, so the sub hands over
            ' to regVB6OCX and returns. That call does nothing unless force is set.
            If Not IO.Directory.Exists(vb6Path) Then
                If force Then
                    modPublic.msgboxEx("Registration path not found: " & vb6Path)
                End If
                Try
                    regVB6OCX(force)
                Catch ex As Exception

                End Try

                Exit Sub
            End If
        Catch ex As Exception
            Try
                regVB6OCX(force)
            Catch ex2 As Exception

            End Try

            Exit Sub
        End Try

        Try
            Dim str1 As String = "\msvbvm60.dll"
            systempath = modPublic.systemPath
            fName = systempath & str1
            ' When the runtime dll exists and force is False, the Else branch exits early. An
            ' unforced call with the runtime present therefore ends in regVB6OCX(False), which
            ' registers nothing.
            If Not System.IO.File.Exists(fName) Or force Then
                str1 = "\dll\vb6\vbrun60sp6.exe"
                fName = Windows.Forms.Application.StartupPath
                fName = fName & str1
                If System.IO.File.Exists(fName) Then
                    Dim a As Microsoft.VisualBasic.MsgBoxResult
                    If force Then
                        a = MsgBoxResult.Ok
                    Else
                        ' Cancel skips only the installer. The method still goes on to copy tools
                        ' and register files.
                        a = MsgBox("Installation missing !  Run: " & fName & "!", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, MsgBoxStyle))
                    End If


                    If a = MsgBoxResult.Ok Then
                        Shell(fName, 1, True)
                    End If
                End If 'IO file exist
            Else
                Try
                    regVB6OCX(force)
                Catch ex As Exception

                End Try
                Exit Sub
            End If
        Catch ex As Exception
            modPublic.msgboxEx(ex)
        End Try

        ' expsrv.dll, gacutil.exe and regasm.exe are each copied into the system path only if
        ' absent there; an existing file is never replaced.
        Try
            'expsrv.dll
            Dim str1 As String = "\expsrv.dll"
            systempath = modPublic.systemPath
            fName = systempath & str1

            If Not IO.File.Exists(fName) Then
                systempath = Windows.Forms.Application.StartupPath
                systempath = systempath & "\dll\vb6\" & str1

                If IO.File.Exists(systempath) Then
                    Try
                        IO.File.Copy(systempath, fName, True)
                    Catch ex As Exception

                    End Try

                Else

                End If

            End If
        Catch ex As Exception

        End Try


        Try
            'gacutil.exe
            Dim str1 As String = "\gacutil.exe"
            systempath = modPublic.systemPath
            fName = systempath & str1

            If Not IO.File.Exists(fName) Then
                systempath = Windows.Forms.Application.StartupPath
                systempath = systempath & "\dll\vb6\" & str1

                If IO.File.Exists(systempath) Then
                    Try
                        IO.File.Copy(systempath, fName, True)
                    Catch ex As Exception

                    End Try

                Else

                End If

            End If
        Catch ex As Exception

        End Try

        Try
            'regasm.exe
            Dim str1 As String = "\regasm.exe"
            systempath = modPublic.systemPath
            fName = systempath & str1

            If Not IO.File.Exists(fName) Then
                systempath = Windows.Forms.Application.StartupPath
                systempath = systempath & "\dll\vb6\" & str1

                If IO.File.Exists(systempath) Then
                    Try
                        IO.File.Copy(systempath, fName, True)
                    Catch ex As Exception

                    End Try

                Else

                End If

            End If
        Catch ex As Exception

        End Try

        ' This pass reads from appPath, while the other passes use StartupPath. If the folder is
        ' missing, GetFiles throws and the outer Catch skips the whole type-library pass.
        Try

            'register type libs

            fName = appPath
            fName &= "\dll\vb6"
            Dim strfname As String

            Dim files As String() = System.IO.Directory.GetFiles(fName, "*.tlb")
            For Each strfname In files
                fName = modPublic.systemPath
                fName = fName & "\" & IO.Path.GetFileName(strfname)

                ' A file missing from the system path is always copied. With force, an existing
                ' one is replaced only when it is newer; without force, existing files are neither
                ' copied nor registered.
                If (Not IO.File.Exists(fName)) Or force Then
                    Try
                        If Not IO.File.Exists(fName) Then
                            IO.File.Copy(strfname, fName, True)
                        Else
                            Dim dt1 As Date = IO.File.GetLastWriteTime(strfname)
                            Dim dt2 As Date = IO.File.GetLastWriteTime(fName)

                            ' DateDiff with "d" counts calendar-day boundaries from the system
                            ' copy's write time to the source's. A system file written late one
                            ' evening and a source written just after midnight give 1 and are
                            ' copied, while two files from the same day give 0 and are not.
                            Dim l As Long = DateDiff("d", dt2, dt1)
                            If l > 0 Then
                                IO.File.Copy(strfname, fName, True)
                            End If
                        End If


                    Catch ex As Exception

                    End Try

                    ' regtlib.exe in winPath is preferred and is first copied there from dll\vb6
                    ' if needed. regsvr32 is used only when it is still absent.
                    Try

                        If Not System.IO.File.Exists(winPath & "\regtlib.exe") Then
                            If System.IO.File.Exists(appPath & "\dll\vb6\regtlib.exe") Then
                                System.IO.File.Copy(appPath & "\dll\vb6\regtlib.exe", winPath & "\regtlib.exe")
                            Else

                            End If
                        End If

                        strfname = modPublic.systemPath
                        If System.IO.File.Exists(winPath & "\regtlib.exe") Then
                            strfname = winPath & "\regtlib.exe " & " " & fName
                        Else
                            strfname = strfname & "\regsvr32.exe " & " " & fName
                        End If

                        ' Registration runs only if the target exists, so a failed copy of a new
                        ' file skips registration silently.
                        If IO.File.Exists(fName) Then
                            Shell(strfname, vbNormalFocus, True)
                        End If

                    Catch ex As Exception
                        modPublic.msgboxEx(ex)
                    End Try

                End If
            Next

        Catch ex As Exception

        End Try


        ' Each dll from the vb6 folder is copied under the same missing-or-newer rule and
        ' registered silently with regsvr32 /s.
        Try
            'register dlls "vbalSGrid6.dll"
            fName = Application.StartupPath
            fName &= "\dll\vb6"
            Dim strfname As String

            Dim files As String() = System.IO.Directory.GetFiles(fName, "*.dll")
            For Each strfname In files
                fName = modPublic.systemPath
                fName = fName & "\" & IO.Path.GetFileName(strfname)

                If (Not IO.File.Exists(fName)) Or force Then
                    Try
                        If Not IO.File.Exists(fName) Then
                            IO.File.Copy(strfname, fName, True)
                        Else
                            Dim dt1 As Date = IO.File.GetLastWriteTime(strfname)
                            Dim dt2 As Date = IO.File.GetLastWriteTime(fName)

                            Dim l As Long = DateDiff("d", dt2, dt1)
                            If l > 0 Then
                                IO.File.Copy(strfname, fName, True)
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        strfname = modPublic.systemPath
                        strfname = strfname & "\regsvr32.exe /s " & fName
                        Shell(strfname, vbNormalFocus, True)

                    Catch ex As Exception
                        modPublic.msgboxEx(ex)
                    End Try

                End If
            Next

        Catch ex As Exception

        End Try

        ' The ocx pass repeats the dll rule for *.ocx files.
        Try
            'register ocx files db8ocx16.ocx
            fName = Application.StartupPath
            fName &= "\dll\vb6"
            Dim strfname As String

            Dim files As String() = System.IO.Directory.GetFiles(fName, "*.ocx")
            For Each strfname In files
                fName = modPublic.systemPath
                fName = fName & "\" & IO.Path.GetFileName(strfname)

                If (Not IO.File.Exists(fName)) Or force Then
                    Try
                        If Not IO.File.Exists(fName) Then
                            IO.File.Copy(strfname, fName, True)
                        Else
                            Dim dt1 As Date = IO.File.GetLastWriteTime(strfname)
                            Dim dt2 As Date = IO.File.GetLastWriteTime(fName)

                            Dim l As Long = DateDiff("d", dt2, dt1)
                            If l > 0 Then
                                IO.File.Copy(strfname, fName, True)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        strfname = modPublic.systemPath
                        strfname = strfname & "\regsvr32.exe /s " & fName
                        Shell(strfname, vbNormalFocus, True)

                    Catch ex As Exception
                        modPublic.msgboxEx(ex)
                    End Try

                End If
            Next
        Catch ex As Exception

        End Try


        Try
            ' force stays True for the rest of the method. So this second dll pass registers every
            ' dll, and the setup step below runs without asking, even for an unforced call.
            force = True
            fName = Application.StartupPath
            fName &= "\dll\vb6"
            Dim strfname As String

            Dim files As String() = System.IO.Directory.GetFiles(fName, "*.dll")
            For Each strfname In files
                fName = modPublic.systemPath
                fName = fName & "\" & IO.Path.GetFileName(strfname)

                If (Not IO.File.Exists(fName)) Or force Then
                    Try
                        If Not IO.File.Exists(fName) Then
                            IO.File.Copy(strfname, fName, True)
                        Else
                            Dim dt1 As Date = IO.File.GetLastWriteTime(strfname)
                            Dim dt2 As Date = IO.File.GetLastWriteTime(fName)

                            Dim l As Long = DateDiff("d", dt2, dt1)
                            If l > 0 Then
                                IO.File.Copy(strfname, fName, True)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        strfname = modPublic.systemPath
                        strfname = strfname & "\regsvr32.exe /s " & fName
                        Shell(strfname, vbNormalFocus, True)
                    Catch ex As Exception
                        modPublic.msgboxEx(ex)
                    End Try

                End If
            Next
        Catch ex As Exception

        End Try

        Try
            'todg8.ocx
            Dim str1 As String = "\todg8.ocx"
            systempath = modPublic.systemPath
            fName = systempath & str1

            ' Because force is True here, the existence check no longer matters: MinSetup1.exe
            ' runs whenever it exists.
            If Not IO.File.Exists(fName) Or force Then
                str1 = "\dll\vb6\MinSetup\MinSetup1.exe"
                fName = Windows.Forms.Application.StartupPath
                fName = fName & str1
                If System.IO.File.Exists(fName) Then
                    Dim a As Microsoft.VisualBasic.MsgBoxResult
                    If force Then
                        a = MsgBoxResult.Ok
                    Else
                        a = MsgBox("Installation missing !  Run: " & fName & "!", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, MsgBoxStyle))
                    End If

                    If a = MsgBoxResult.Ok Then
                        Shell(fName, 1, True)
                    End If
                End If

            End If

        Catch ex As Exception
            modPublic.msgboxEx(ex)
        End Try

        ' Called with force True, so the two ocx files are registered.
        Try
            regVB6OCX(force)

        Catch ex As Exception
        End Try

        ' This message shows on every path that reaches the end, whatever the earlier steps did,
        ' since their errors were caught along the way.
        Try
            MsgBox("Registration done!", CType(MsgBoxStyle.SystemModal, MsgBoxStyle), "Registration")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Does nothing unless force is True. Each ocx is registered only if already in the system
    ''' path, and in its own Try, so a failure on the first does not stop the second.
    ''' </summary>
    Private Sub regVB6OCX(ByVal force As Boolean)

        Try
            If force Then
                Dim systempath As String
                systempath = modPublic.systemPath
                Try
                    Dim fname As String
                    If System.IO.File.Exists(systempath & "\slide.ocx") Then
                        fname = systempath & "\regsvr32.exe /s " & systempath & "\slide.ocx"
                        Shell(fname, 1, True)
                    End If

                Catch ex As Exception
                    modPublic.msgboxEx(ex)
                End Try

                Try
                    Dim fname As String
                    If System.IO.File.Exists(systempath & "\cadviewlib.ocx") Then
                        fname = systempath & "\regsvr32.exe /s " & systempath & "\cadviewlib.ocx"
                        Shell(fname, 1, True)
                    End If

                Catch ex As Exception
                    modPublic.msgboxEx(ex)
                End Try
            End If

        Catch ex As Exception
        End Try

    End Sub

End Module
