' Loads the machining data for one profile and step number, either from external parameter data or
' from OleDb database tables, and then draws tool and marking DXF pictures on the visualization
' control. loadToolDxfData decides whether the cached actBearbData is still valid and calls
' loadToolRegister. loadToolRegister fills actBearbData, actVisual.SafetyData and the cmbParameter
' entries, then calls writeFeedbackData. createToolMarkingData rebuilds toolPic and markPic from
' actBearbData through addToolDxfData, addMarkingData and addSpzToolDxfData, and moveToolPicture
' and ShowMarkings redraw from those arrays. Both arrays keep their top slot unfilled, so the
' filled entries run from 0 to UBound-1.
#Region "Imports"
Imports System.Drawing
Imports projNetMain.modMain
Imports projFip.modCommon
Imports System.Data.OleDb
Imports System.IO
Imports projProfilDXFVisu.modGlobal
#End Region

Partial Public Class ctrlProfilDXFVisu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Connection string for each OleDb connection that loadToolRegister opens.
    ''' </summary>
    Private sDBConnectionString As String
    ''' <summary>
    ''' Profile picture whose RefData zoom and bounds are copied into new tool and marking pictures.
    ''' </summary>
    Dim profilPic As dxfLoaded
    ''' <summary>
    ''' Tool pictures. createToolMarkingData resets this to one empty slot. Each successful add
    ''' fills the top slot and grows the array by one, so loops stop at UBound-1.
    ''' </summary>
    Dim toolPic() As dxfLoaded
    ''' <summary>
    ''' Marking pictures, kept with the same empty-top-slot rule as toolPic.
    ''' </summary>
    Dim markPic() As dxfLoaded
    ''' <summary>
    ''' Supplies ExtParamData when the data come from outside, and receives the SafetyData read from
    ''' ProfilListe.
    ''' </summary>
    Dim actVisual As visualingData
    ''' <summary>
    ''' Key passed to getToolPicPath to find normal tool pictures.
    ''' </summary>
    Const CFG_TOOLPATH As String = "WkzBearb"
    ''' <summary>
    ''' Key passed to getToolPicPath to find special or safety tool pictures.
    ''' </summary>
    Const CFG_SPZTOOLPATH As String = "SpzBearb"
    ' Load relevant processing data from database
    Private Function loadToolDxfData(ByVal profilname As String, Optional ByVal bNr As Long = 0, Optional ByVal toolColor As Color = Nothing, Optional ByVal selParam As String = "", Optional ByVal bearbDataFromExtern As Boolean = False) As Integer
        ' Return codes: 0 on success or for an empty profile name, 1004 when loadToolRegister
        ' supplied no data, and 1010 on an exception such as a Nothing profile name.
        Dim iRet As Integer = 0

        Try
            ' The cached actBearbData is kept only if its BNr is 0 or less or equals bNr, the
            ' profile name is unchanged, and checkDataChangeFromExtern reports no change. For
            ' example, cached BNr 3 on profile "A" is kept for a request of BNr 3 on "A" but is
            ' replaced for BNr 4.
            If profilname.Length > 0 Then
                'Delete actual Toolpic data if BNr is changed
                If Not ((actBearbData.BNr <= 0 OrElse actBearbData.BNr = bNr) AndAlso actBearbData.Profilname = profilname) OrElse (checkDataChangeFromExtern(bearbDataFromExtern)) Then
                    'B'm Wechsel muss neu gelesen werden
                    actBearbData = New processingData
                End If
                ' Runs whether or not the cache was discarded, before loadToolRegister adds new
                ' entries to cmbParameter.
                resetParameterDataDisplay()

                'Load PictureData
                If loadToolRegister(profilname, bNr, bearbDataFromExtern) = 0 Then
                    ' loadToolRegister returns 0 when no source supplied data, for example when
                    ' there is no row for this BNr, or BNr is 0 or less and no external data are
                    ' used.
                    iRet = 1004
                End If
            End If
        Catch ex As Exception
            iRet = 1010
        End Try
        Return iRet
    End Function
    ''' <summary>
    ''' Fills actBearbData from actVisual.ExtParamData or from ProfilBearbeitungsdaten, then works
    ''' out the tool number, angle and length, loads the NC parameters, and returns 1 only when a
    ''' data source was found.
    ''' </summary>
    Private Function loadToolRegister(ByVal profilName As String, ByVal BNr As Long, ByVal getDataFromExtern As Boolean) As Integer
        Dim bBNrExist As Boolean = False
        Dim bDbOpen As Boolean = False
        ' One connection and one command serve every query in this method. Each block sets
        ' ConnectionString and reopens the connection after the previous Finally has closed it.
        Dim objConnection As New System.Data.OleDb.OleDbConnection
        Dim objCommand As New System.Data.OleDb.OleDbCommand
        Dim objDataReader As OleDbDataReader = Nothing
        ' Stays 0 when ProfilListe has no matching row, so the later queries then filter on
        ' IDProfilname=0.
        Dim IDProfilname As Long
        Dim bReady As Boolean = False
        Dim I As Integer
        ' The result stays 0 unless bReady is reached further down.
        loadToolRegister = 0
        Try

            ' External branch: the step values come from ExtParamData, and only the safety
            ' geometry is read from the database.
            If getDataFromExtern Then

                actBearbData.BNr = actVisual.ExtParamData.BNr
                actBearbData.Profilname = profilName
                actBearbData.Wkz = actVisual.ExtParamData.Wkz
                actBearbData.yPos = actVisual.ExtParamData.yPos
                ' In this branch YPos, ZPos and Tiefe are always listed in cmbParameter. The
                ' database branch lists only the columns it actually finds.
                cmbParameter.Items.Add("YPos")
                actBearbData.zPos = actVisual.ExtParamData.zPos
                cmbParameter.Items.Add("ZPos")
                actBearbData.Tiefe = actVisual.ExtParamData.Tiefe
                cmbParameter.Items.Add("Tiefe")
                actBearbData.IDParam = actVisual.ExtParamData.IDParam
                actBearbData.picColor = actVisual.ExtParamData.picColor
                actBearbData.bFromExtern = True


                Try
                    ' Read Safetydata from database
                    objConnection.ConnectionString = sDBConnectionString
                    objConnection.Open()
                    objCommand.Connection = objConnection
                    ' OleDb matches ? placeholders by position, not by the name given to
                    ' AddWithValue, so parameter order must follow placeholder order.
                    objCommand.CommandText = "SELECT ProfilBreite, ProfilHoehe, ProfilKreisYPos, ProfilKreisZPos, ProfilKreisRadius FROM ProfilListe WHERE Profilname=?;"
                    objCommand.Parameters.Clear()
                    objCommand.Parameters.AddWithValue("Profilname", profilName)
                    objDataReader = objCommand.ExecuteReader()

                    ' Without a matching row, SafetyData keeps whatever values it held before.
                    If objDataReader.Read Then
                        With actVisual.SafetyData
                            ' A DBNull column makes CSng throw. The Catch then ends the read, and
                            ' the fields assigned so far are kept.
                            .Radius = CSng(objDataReader.Item("ProfilKreisRadius"))
                            .KreisX = CSng(objDataReader.Item("ProfilKreisYPos"))
                            .KreisY = CSng(objDataReader.Item("ProfilKreisZPos"))
                            .PrfHeight = CSng(objDataReader.Item("ProfilHoehe"))
                            .PrfWidth = CSng(objDataReader.Item("ProfilBreite"))
                        End With
                    Else

                    End If

                Catch ex As Exception
                Finally
                    'Close DB operation
                    If objDataReader IsNot Nothing Then objDataReader.Close()
                    If objConnection IsNot Nothing Then objConnection.Close()
                End Try


                ' Set even when the ProfilListe read failed, because the external data alone are
                ' enough to continue.
                bReady = True
            Else
                ' Without external data, a BNr of 0 or less leaves bReady False, so the method
                ' returns 0.
                If BNr > 0 Then
                    Try
                        ' Read Safetydata from database
                        objConnection.ConnectionString = sDBConnectionString
                        objConnection.Open()
                        objCommand.Connection = objConnection
                        objCommand.CommandText = "SELECT IDProfilname, ProfilBreite, ProfilHoehe, ProfilKreisYPos, ProfilKreisZPos, ProfilKreisRadius FROM ProfilListe WHERE Profilname=?;"
                        objCommand.Parameters.Clear()
                        objCommand.Parameters.AddWithValue("Profilname", profilName)
                        objDataReader = objCommand.ExecuteReader()
                        If objDataReader.Read Then
                            ' The ID is needed for the ProfilBearbeitungsdaten query that follows,
                            ' which is keyed by ID and not by name.
                            IDProfilname = CInt(objDataReader.Item("IDProfilname"))
                            With actVisual.SafetyData
                                .Radius = CSng(objDataReader.Item("ProfilKreisRadius"))
                                .KreisX = CSng(objDataReader.Item("ProfilKreisYPos"))
                                .KreisY = CSng(objDataReader.Item("ProfilKreisZPos"))
                                .PrfHeight = CSng(objDataReader.Item("ProfilHoehe"))
                                .PrfWidth = CSng(objDataReader.Item("ProfilBreite"))
                            End With
                        End If
                        ' The reader must be closed before the same command runs its next query on
                        ' this connection.
                        objDataReader.Close()
                        objCommand.Parameters.Clear()
                        ' Both numbers are placed in the SQL as text. For example, ID 12 and BNr 3
                        ' give "... Where IDProfilname=12 AND BNr=3".
                        objCommand.CommandText = "Select BNr, Wkz, IDParameter, IDProfilname, YPos, ZPos, Tiefe FROM ProfilBearbeitungsdaten Where IDProfilname=" & IDProfilname & " AND BNr=" & BNr
                        objDataReader = objCommand.ExecuteReader()
                        ' Only the first matching row is used. If there is no row, bReady stays
                        ' False.
                        If objDataReader.Read Then
                            actBearbData.Profilname = profilName
                            With objDataReader
                                ' Columns are matched by name. YPos, ZPos and Tiefe are also added
                                ' to cmbParameter in the order the columns come.
                                For iCol As Integer = 0 To .FieldCount - 1

                                    If .GetName(iCol) = "BNr" Then
                                        ' A DBNull value makes CLng throw. The Catch then leaves
                                        ' bReady False, so the step counts as not found.
                                        actBearbData.BNr = CLng(.GetValue(iCol))

                                    ElseIf .GetName(iCol) = "Wkz" Then
                                        actBearbData.Wkz = CLng(.GetValue(iCol))

                                    ElseIf .GetName(iCol) = "IDParameter" Then
                                        actBearbData.IDParam = CLng(.GetValue(iCol))


                                    ElseIf .GetName(iCol) = "YPos" Then
                                        actBearbData.yPos = CDbl(.GetValue(iCol))
                                        cmbParameter.Items.Add(.GetName(iCol))

                                    ElseIf .GetName(iCol) = "ZPos" Then
                                        actBearbData.zPos = CDbl(.GetValue(iCol))
                                        cmbParameter.Items.Add(.GetName(iCol))

                                    ElseIf .GetName(iCol) = "Tiefe" Then
                                        actBearbData.Tiefe = CDbl(.GetValue(iCol))
                                        cmbParameter.Items.Add(.GetName(iCol))


                                    End If

                                Next iCol
                            End With
                            ' Steps loaded from the database are drawn in blue. External steps
                            ' bring their own picColor.
                            actBearbData.picColor = Color.Blue
                            actBearbData.bFromExtern = False
                            bReady = True
                        End If

                    Catch ex As Exception
                    Finally
                        'Close DB operation
                        If objDataReader IsNot Nothing Then objDataReader.Close()
                        If objConnection IsNot Nothing Then objConnection.Close()
                    End Try
                End If
            End If
            If bReady Then

                ' WkzNr keeps the full tool number. Wkz becomes the number used to look up the
                ' tool picture.
                actBearbData.WkzNr = actBearbData.Wkz
                ' 03042015 for Pac Values of Tool -2
                If actBearbData.Wkz > 9999 Then
                    ' Das Werkzeug 
                    ' 51 bis 64 12340
                    ' 71 bis 84 12441
                    ' 91 bis 96 12442
                    actBearbData.Wkz = CLng(actBearbData.WkzNr \ 10)
                    ' A tool number above 9999 is first cut by integer division by 10 (12345
                    ' becomes 1234). The full number is restored only if getToolPicPath returns a
                    ' non-empty path for it.
                    If getToolPicPath(actBearbData.WkzNr.ToString, CFG_TOOLPATH).Length Then
                        actBearbData.Wkz = actBearbData.WkzNr
                    End If

                End If
                ' Reset so that a previous step's angle or length is not kept when the tool has no
                ' configuration entry.
                actBearbData.WkzWinkel = 0
                actBearbData.WkzLaenge = 0

                ' The configuration lookup below is compiled only when BTPAS is 0.
                If actBearbData.WkzNr > 0 Then
#If BTPAS = 0 Then

                    ' The lookup is keyed by the full WkzNr, not by the possibly shortened Wkz.
                    If dicToolConfig.ContainsKey(actBearbData.WkzNr) Then
                        ' Angle and length are read in separate Try blocks, so a failing angle
                        ' read does not stop the length read.
                        Try
                            ' Read from WKZ - DB Rotation
                            actBearbData.WkzWinkel = dicToolConfig.Item(CLng(actBearbData.WkzNr.ToString)).Angle
                        Catch
                        End Try
                        Try
                            ' Read from WKZ - DB Rotation
                            actBearbData.WkzLaenge = dicToolConfig.Item(CLng(actBearbData.WkzNr.ToString)).Length
                        Catch
                        End Try
                    End If
#End If
                End If


                Try
                    ' External NC parameters are used unless ExtParamData.IDParam is -2. Because
                    ' IDParam was copied from ExtParamData, -2 sends external steps into the
                    ' database lookup below.
                    If getDataFromExtern AndAlso Not (actVisual.ExtParamData.IDParam = -2) Then

                        ' Index 0 is skipped. Every entry is copied, but only nonzero ones become
                        ' cmbParameter entries named Tiefe1, Tiefe2 and so on.
                        For I = 1 To actBearbData.NcParam.Tiefe.Length - 1
                            actBearbData.NcParam.Tiefe(I) = actVisual.ExtParamData.NcParam.Tiefe(I)
                            If actVisual.ExtParamData.NcParam.Tiefe(I) = 0 Then
                            Else
                                cmbParameter.Items.Add("Tiefe" & I.ToString)
                            End If
                        Next I
                        ' Same rule for Param1 and up: all values are copied, and only nonzero
                        ' ones are listed.
                        For I = 1 To actBearbData.NcParam.Param.Length - 1
                            actBearbData.NcParam.Param(I) = actVisual.ExtParamData.NcParam.Param(I)
                            If actVisual.ExtParamData.NcParam.Param(I) = 0 Then
                            Else
                                cmbParameter.Items.Add("Param" & I.ToString)
                            End If
                        Next I

                        ' The angle is taken only if it is nonzero and at most 360. For example,
                        ' -30 is accepted but 400 is rejected.
                        If actVisual.ExtParamData.WkzWinkel <> 0 AndAlso actVisual.ExtParamData.WkzWinkel <= 360 Then
                            actBearbData.WkzWinkel = actVisual.ExtParamData.WkzWinkel
                            cmbParameter.Items.Add("WkzWinkel")
                        End If

                        ' The offset is always copied, but listed only when it is nonzero.
                        actBearbData.NcParam.VorPosOffset = actVisual.ExtParamData.NcParam.VorPosOffset
                        If Not actVisual.ExtParamData.NcParam.VorPosOffset = 0 Then
                            cmbParameter.Items.Add("VorPosOffset")
                        End If

                        For I = 1 To actBearbData.NcParam.VorPosTiefe.Length - 1
                            actBearbData.NcParam.VorPosTiefe(I) = actVisual.ExtParamData.NcParam.VorPosTiefe(I)
                            If actVisual.ExtParamData.NcParam.VorPosTiefe(I) = 0 Then
                            Else
                                cmbParameter.Items.Add("VorPosTiefe" & I.ToString)
                            End If
                        Next I
                        ' A zero external length keeps the length read from the tool
                        ' configuration.
                        If Not actVisual.ExtParamData.WkzLaenge = 0 Then
                            actBearbData.WkzLaenge = actVisual.ExtParamData.WkzLaenge
                        End If

                    Else
                        ' Die Werte sind bereits mit IDParameter von DB gesetzt, der Rest wird so gesetzt
                        If actBearbData.IDParam = -2 Then
                            ' For IDParam -2, the real IDParameter is looked up by profile ID and
                            ' step number. If no row is found, IDParam stays -2 and the parameter
                            ' query below uses -2.
                            Try
                                ' Read Safetydata from database
                                objConnection.ConnectionString = sDBConnectionString
                                objConnection.Open()
                                objCommand.Connection = objConnection
                                objCommand.CommandText = "SELECT IDProfilname FROM ProfilListe WHERE Profilname=?;"
                                objCommand.Parameters.Clear()
                                objCommand.Parameters.AddWithValue("Profilname", profilName)
                                objDataReader = objCommand.ExecuteReader()

                                If objDataReader.Read Then
                                    IDProfilname = CInt(objDataReader.Item("IDProfilname"))

                                Else
                                End If
                                ' Closed before the command is reused for the
                                ' ProfilBearbeitungsdaten query.
                                objDataReader.Close()

                                objCommand.Parameters.Clear()
                                objCommand.CommandText = "Select IDParameter FROM ProfilBearbeitungsdaten Where IDProfilname=" & IDProfilname & " AND BNr=" & actBearbData.BNr
                                objDataReader = objCommand.ExecuteReader()
                                If objDataReader.Read Then
                                    actBearbData.IDParam = CLng(objDataReader.Item("IDParameter"))
                                End If
                            Catch ex As Exception
                            Finally
                                'Close DB operation
                                If objDataReader IsNot Nothing Then objDataReader.Close()
                                If objConnection IsNot Nothing Then objConnection.Close()


                            End Try
                        End If

                        ' Reads the Parametername/Wert rows for actBearbData.IDParam and sorts
                        ' them into NcParam, WkzWinkel and WkzLaenge.
                        Try
                            ' Read Safetydata from database
                            objConnection.ConnectionString = sDBConnectionString
                            objConnection.Open()
                            objCommand.Connection = objConnection
                            objCommand.Parameters.Clear()
                            ' The query name is bracketed because it contains spaces and a hyphen.
                            objCommand.CommandText = "Select * FROM  [NC-ParameterListe Query] Where IDParameter=" & actBearbData.IDParam
                            objDataReader = objCommand.ExecuteReader()
                            ' The loop runs inside the Try, so a name that fails to
                            ' convert ends it, and the later parameters are not read.
                            Do While objDataReader.Read
                                Dim sKey As String
                                Dim sVal As String
                                Dim dVal As Double


                                With objDataReader
                                    ' Keys are matched by substring, in order. sTiefe must be
                                    ' tested before Tiefe, because every name containing sTiefe
                                    ' also contains Tiefe.
                                    sKey = .Item("Parametername").ToString
                                    sVal = .Item("Wert").ToString
                                    ' Wert must be numeric text in the current culture. Rows
                                    ' with an empty or non-numeric Wert are skipped.
                                    If Not Double.TryParse(sVal, dVal) Then Continue Do

                                    If sKey.Contains("sTiefe") Then
                                        ' The index is the single character at position 11. For
                                        ' example, "VorPosTiefe3" fills VorPosTiefe(3), while
                                        ' indices above 5 are ignored.
                                        If sKey.Length > 11 Then
                                            I = CInt(sKey.Substring(11, 1))
                                            If I > 5 Then
                                            Else
                                                actBearbData.NcParam.VorPosTiefe(I) = dVal
                                                cmbParameter.Items.Add(sKey)
                                            End If
                                        End If
                                    ElseIf sKey.Contains("Tiefe") Then
                                        If sKey.Length > 5 Then
                                            ' The index is the character right after "Tiefe". For
                                            ' example, "Tiefe2" fills Tiefe(2); a bare "Tiefe" is
                                            ' too short and is ignored.
                                            I = CInt(sKey.Substring(5, 1))
                                            If I > 5 Then
                                            Else
                                                actBearbData.NcParam.Tiefe(I) = dVal
                                                cmbParameter.Items.Add(sKey)
                                            End If
                                        End If

                                    ElseIf sKey.Contains("Param") Then
                                        If sKey.Length > 5 Then
                                            ' For example, "Param7" fills Param(7). Indices above
                                            ' 8 are ignored.
                                            I = CInt(sKey.Substring(5, 1))
                                            If I > 8 Then
                                            Else
                                                actBearbData.NcParam.Param(I) = dVal
                                                cmbParameter.Items.Add(sKey)
                                            End If


                                        End If
                                    ElseIf sKey.Contains("WkzWinkel") Then

                                        ' Same angle range as for external data: nonzero and at
                                        ' most 360.
                                        If dVal <> 0 AndAlso dVal <= 360 Then
                                            actBearbData.WkzWinkel = dVal
                                            cmbParameter.Items.Add(sKey)
                                        End If
                                    ElseIf sKey = "VorposOffset" Then
                                        actBearbData.NcParam.VorPosOffset = dVal
                                        cmbParameter.Items.Add(sKey)

                                    ElseIf sKey = "WkzLanege" Then
                                        If Not dVal = 0 Then
                                            actBearbData.WkzLaenge = dVal
                                        End If

                                    End If
                                End With
                            Loop

                        Catch ex As Exception
                        Finally
                            'Close DB operation
                            If objDataReader IsNot Nothing Then objDataReader.Close()
                            If objConnection IsNot Nothing Then objConnection.Close()


                        End Try

                    End If
                Catch ex As Exception

                End Try

                ' Reached only when bReady is True, after all parameter loading, including loads
                ' whose errors were caught.
                writeFeedbackData(True)
                ' 1 tells loadToolDxfData that step data are available.
                loadToolRegister = 1
            End If
        Catch ex As Exception
        Finally

        End Try
    End Function
    ' ToolData an Markingpunkt legen
    Private Function createToolMarkingData(ByVal profilname As String) As Integer
        ' Returns 0 for an empty name and also when an inner step throws. 1010 comes only from the
        ' outer Catch.
        Dim iRet As Integer = 0
        Try
            If profilname.Length > 0 Then
                ' Discards all earlier pictures and leaves each array with a single empty slot.
                ReDim toolPic(0)
                ReDim markPic(0)


                Try
                    With actBearbData

                        ' The main tool is added first, so when its picture loads it sits at
                        ' toolPic index 0.
                        addToolDxfData(.Wkz.ToString, .yPos, .zPos, .Tiefe, .WkzWinkel, .picColor)

                        ' Das muss in die Profilpicture Funktion Addprofildata
                        If toolPic.GetUpperBound(0) = 0 Then
                            Call addMarkingData("HC" & .BNr, CSng(.yPos), CSng(.zPos), CSng(.Tiefe), .WkzWinkel, 5, , Color.Green)
                        End If
                        ' A depth of 0 means prepositioning only: one VP marker with the default
                        ' kind 0 and black.
                        If .Tiefe = 0 Then ' Vorpositionierung
                            Call addMarkingData("VP" & .BNr, CSng(.yPos), CSng(.zPos))
                        Else
                            ' Verticle Offset of PreCutting
                            If Not .NcParam.VorPosOffset = 0 Then
                                ' The offset is negated into the marker depth. For example,
                                ' VorPosOffset 2.5 gives depth -2.5.
                                Call addMarkingData("VP" & .BNr, CSng(.yPos), CSng(.zPos), CSng(.NcParam.VorPosOffset * -1), .WkzWinkel, 7, , Color.Red)
                            End If
                            ' Bearbeitungswerzeug
                            Call addMarkingData("BW" & .BNr, CSng(.yPos), CSng(.zPos), CSng(.Tiefe), .WkzWinkel, 1, , Color.Red)

                        End If
                        ' Safety or spezial Tool
                        If dicSpezConfig.Count Then
                            ' Str puts a leading space before a non-negative number (" 1234"), and
                            ' addSpzToolDxfData trims it off.
                            addSpzToolDxfData(Str(.WkzNr), .yPos, .zPos, .Tiefe, .WkzWinkel, .WkzLaenge, .picColor)
                        End If

                    End With
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            iRet = 1010
        End Try
        Return iRet
    End Function
#Region "Private Add DXF-Data Function"

    ''' <summary>
    ''' Returns 1 when getToolPicPath finds no picture and 0 otherwise. A failed DXF import still
    ''' returns 0 but adds no slot.
    ''' </summary>
    Private Function addToolDxfData(ByVal tool As String, ByVal yPrePos As Double, ByVal zPrePos As Double, ByVal depth As Double, Optional ByVal rot As Double = 0, Optional ByVal colour As Color = Nothing, Optional ByVal toolText As String = "") As Integer
        Dim iRet As Integer
        Dim toolPicPath As String
        Dim I As Integer

        Try
            tool = tool.Trim
#If BTPAS = 0 Then
            toolPicPath = getToolPicPath(tool, CFG_TOOLPATH)
#End If
            ' The top slot is the empty one that receives the new picture.
            I = toolPic.GetUpperBound(0)
            If toolPicPath.Length > 0 Then
                ' The slot is filled and the array grown only when ImportDXF reports success.
                ' Otherwise the same top slot is reused by the next add.
                If modDxf.ImportDXF(toolPicPath, toolPic(I).dxfData, True) Then
                    toolPic(I).dxfData.RefData.refX_mm = CSng(yPrePos)
                    toolPic(I).dxfData.RefData.refY_mm = CSng(zPrePos)
                    toolPic(I).dxfData.RefData.ToolDistance = CSng(depth)
                    toolPic(I).dxfData.RefData.ToolAngle = CSng(rot)
                    ' The profile zoom is used only when the profile RefData is Ok. Otherwise the
                    ' zoom falls back to 1.
                    If profilPic.dxfData.RefData.Ok Then
                        toolPic(I).dxfData.RefData.actZoom = profilPic.dxfData.RefData.actZoom
                    Else
                        toolPic(I).dxfData.RefData.actZoom = 1
                    End If

                    ' Comparing with Nothing tests for the default (empty) Color. Empty becomes
                    ' blue in the stored picColor, but MergeToolDXF receives the caller's colour
                    ' as passed.
                    If colour = Nothing Then
                        toolPic(I).picColor = Color.Blue
                    Else
                        toolPic(I).picColor = colour
                    End If
                    toolPic(I).picSign = toolText
                    ' The trimmed tool number is stored as filename; moveToolPicture finds
                    ' pictures by this name.
                    toolPic(I).filename = tool
                    MergeToolDXF(picVisuDxf, toolPic(I).dxfData, rot, colour, toolText)
                    ' Grows the array so the top slot is empty again.
                    ReDim Preserve toolPic(I + 1)
                End If

            Else
                iRet = 1
            End If
            addToolDxfData = iRet
        Catch ex As Exception
        End Try
        addToolDxfData = iRet
    End Function

    'ReDraw the ToolPicture
    Private Sub moveToolPicture(ByVal tool As String, ByVal xPos As Double, ByVal yPos As Double)
        Dim I As Integer
        Dim bReady As Boolean

        Try
            tool = tool.Trim
            ' Does nothing when no tool picture is loaded or the tool name is empty.
            If toolPic.GetUpperBound(0) = 0 OrElse tool.Length = 0 Then
            Else

                bReady = False
                ' The search stops before the empty top slot. Only the first picture whose
                ' filename equals the tool is moved, with its depth reset to 0.
                For I = 0 To UBound(toolPic) - 1
                    If toolPic(I).filename = tool Then
                        toolPic(I).dxfData.RefData.refX_mm = CSng(xPos)
                        toolPic(I).dxfData.RefData.refY_mm = CSng(yPos)
                        toolPic(I).dxfData.RefData.ToolDistance = 0 'Accumulate stroke in the moveTool function
                        bReady = True
                        MergeToolDXF(picVisuDxf, toolPic(I).dxfData, toolPic(I).dxfData.RefData.ToolAngle, toolPic(I).picColor, toolPic(I).picSign)
                        Exit For
                    End If
                Next I
                ' Double toolpic data for safety area!!!!!!!
                For I = 0 To UBound(toolPic) - 1
                    ' The matching special picture, named "SPZ" plus the tool number by
                    ' addSpzToolDxfData, moves to the same point and returns to its StartValue
                    ' depth.
                    If toolPic(I).filename = "SPZ" & tool Then
                        toolPic(I).dxfData.RefData.refX_mm = CSng(xPos)
                        toolPic(I).dxfData.RefData.refY_mm = CSng(yPos)
                        toolPic(I).dxfData.RefData.ToolDistance = toolPic(I).dxfData.RefData.StartValue 'Accumulate stroke in the moveTool function
                        ' Test für bearbeitungsebene
                        MergeToolDXF(picVisuDxf, toolPic(I).dxfData, toolPic(I).dxfData.RefData.ToolAngle, toolPic(I).picColor, toolPic(I).picSign)
                        bReady = True
                        Exit For
                    End If
                Next I
            End If

        Catch ex As Exception
        End Try
    End Sub

    'Add Special-Toolpicture with accumulated stroke 
    Private Function addSpzToolDxfData(ByVal tool As String, ByVal yPrePos As Double, ByVal zPrePos As Double, ByVal depth As Double, Optional ByVal rot As Double = 0, Optional ByVal wkzLen As Double = 0, Optional ByVal colour As Color = Nothing, Optional ByVal toolText As String = "") As Integer
        ' Returns 1 when dicSpezConfig is empty or the tool text is not numeric. Otherwise it
        ' returns 0, even when nothing was added.
        Dim spzToolPicPath As String
        Dim iRet As Integer
        Dim I As Integer
        Dim vorsp As Double
        Dim spz As String
        Dim bIsNumeric As Boolean
        Try

            If dicSpezConfig.Count > 0 Then

                tool = Trim(tool)
                ' If no picture exists for the full number, it is divided by 10 and looked up
                ' again. For example, "12345" becomes "1234".
                spzToolPicPath = getToolPicPath(tool, CFG_SPZTOOLPATH)
                If spzToolPicPath.Length = 0 Then
                    tool = CStr(CInt(tool) \ 10)
                    spzToolPicPath = getToolPicPath(tool, CFG_SPZTOOLPATH)
                End If

                If Len(spzToolPicPath) Then
                    Try
                        ' If the configuration lookup throws for this number, the number is
                        ' divided by 10 again before the ContainsKey check below.
                        Try
                            ' Safety/Spezial Tool
                            vorsp = dicSpezConfig.Item(CLng(tool))
                        Catch ex As Exception

                            tool = CStr(CInt(tool) \ 10)
                        End Try
                        Try
                            If dicSpezConfig.ContainsKey(CLng(tool)) Then
                                vorsp = dicSpezConfig.Item(CLng(tool))
                                I = toolPic.GetUpperBound(0)
                                If modDxf.ImportDXF(spzToolPicPath, toolPic(I).dxfData, True) Then
                                    toolPic(I).dxfData.RefData.refX_mm = CSng(yPrePos)
                                    toolPic(I).dxfData.RefData.refY_mm = CSng(zPrePos)
                                    ' StartValue is vorsp minus wkzLen, and ToolDistance adds the
                                    ' depth. For example, depth 10, wkzLen 50 and vorsp 5 give
                                    ' StartValue -45 and ToolDistance -35.
                                    toolPic(I).dxfData.RefData.StartValue = CSng(-wkzLen + vorsp)
                                    toolPic(I).dxfData.RefData.ToolDistance = CSng(depth - wkzLen + vorsp)
                                    toolPic(I).dxfData.RefData.ToolAngle = CSng(rot)

                                    ' Unlike addToolDxfData, an empty colour is stored unchanged
                                    ' here.
                                    toolPic(I).picColor = colour
                                    toolPic(I).picSign = toolText
                                    ' The "SPZ" prefix keeps this picture apart from the normal
                                    ' tool picture with the same number in moveToolPicture.
                                    toolPic(I).filename = "SPZ" & tool
                                    MergeToolDXF(picVisuDxf, toolPic(I).dxfData, rot, colour, toolText)
                                    ReDim Preserve toolPic(I + 1)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                    End Try

                End If


            Else
                iRet = 1
            End If
            addSpzToolDxfData = iRet
        Catch
            addSpzToolDxfData = 1
        End Try
    End Function

    ' Add all Marking that should be display on the profile
    Private Function addMarkingData(ByVal marking As String, Optional ByVal yPos As Single = 0, Optional ByVal zPos As Single = 0, Optional ByVal depth As Single = 0, Optional ByVal rot As Double = 0, Optional ByVal kind As Integer = 0, Optional ByVal moveToolPic As String = Nothing, Optional ByVal colour As Color = Nothing, Optional ByVal markingText As String = "") As Integer
        Dim I As Integer
        Try

            ' Fills the empty top slot of markPic.
            I = markPic.GetUpperBound(0)

            ' Markings without a colour are drawn in black.
            If colour = Nothing Then colour = Color.Black
            ' Zoom and bounds are copied from the profile picture without checking RefData.Ok,
            ' unlike in addToolDxfData.
            markPic(I).dxfData.RefData.actZoom = profilPic.dxfData.RefData.actZoom
            markPic(I).dxfData.RefData.xBound = profilPic.dxfData.RefData.xBound
            markPic(I).dxfData.RefData.yBound = profilPic.dxfData.RefData.yBound
            markPic(I).dxfData.RefData.refX_mm = yPos
            markPic(I).dxfData.RefData.refY_mm = zPos
            markPic(I).dxfData.RefData.ToolDistance = depth

            markPic(I).dxfData.RefData.ToolAngle = CSng(rot)
            markPic(I).picColor = colour
            markPic(I).picKind = kind
            markPic(I).picSign = markingText
            markPic(I).filename = marking
            ReDim Preserve markPic(I + 1)
            ' Painting comes before the tool move below, which reads DotPointX and DotPointY from
            ' this slot when the depth is nonzero.
            modDxf.Paint_MarkingPoint(picVisuDxf, markPic(I).dxfData, kind, markPic(I).picColor, markPic(I).picSign)


            'Move ToolPic  to correct Postion
            If markingText.ToLower.Contains("ypos") OrElse markingText.ToLower.Contains("zpos") Then
            Else
                ' Markings whose text mentions ypos or zpos, in any case, never move a tool.
                ' Otherwise a tool moves only when a tool name is given.
                If moveToolPic IsNot Nothing Then
                    ' A nonzero depth moves the tool to the marking's dot point. A depth of 0 uses
                    ' the marking's reference position.
                    If depth <> 0 Then
                        moveToolPicture(moveToolPic, markPic(I).dxfData.RefData.DotPointX, markPic(I).dxfData.RefData.DotPointY)
                    Else
                        moveToolPicture(moveToolPic, markPic(I).dxfData.RefData.refX_mm, markPic(I).dxfData.RefData.refY_mm)
                    End If
                End If
            End If
        Catch
        End Try
        ' Always returns 0, including after a caught exception.
        addMarkingData = 0
    End Function
    ' Zeichnet alle Markierungen neu.....dabei ist eigentlich nur wichtig,
    ' daß nicht der den Button versehentlich anwählt
    Private Sub ShowMarkings()


        Try


            ' A UBound of 0 means only the empty slot exists, so no marking is repainted.
            If UBound(markPic) = 0 Then
                ' nothing to do

            Else
                ' Repaints each filled marking with the kind, colour and text stored when it was
                ' added.
                For i As Integer = 0 To UBound(markPic) - 1
                    modDxf.Paint_MarkingPoint(picVisuDxf, markPic(i).dxfData, markPic(i).picKind, markPic(i).picColor, markPic(i).picSign)
                Next i
            End If
            ' The profile and tools are shown even when there are no markings.
            modDxf.Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)
        Catch
        End Try


    End Sub

#End Region
    ' Profilname ohne Extension incl. Zusätze übergeben
    ' wenn als Option ein anderer Bearbeitungsteiletext geliefert wird, wird versucht
    ' diesen zu extrahieren
    Private Function getProjectName(ByVal sPath As String, Optional ByVal getFixName As String = Nothing) As String
        ' Returns an empty string when no path segment matches or an exception occurs.
        Dim Arr() As String
        Dim I As Integer
        getProjectName = ""
        Try
            ' Segments are scanned from the last one backward. The first non-empty segment whose
            ' uppercase text contains "AT" or "BAZ" anywhere wins.
            Arr = sPath.Split("\")


            For I = Arr.Count - 1 To 0 Step -1
                If Arr(I).Length Then
                    Arr(I) = Arr(I).ToUpper
                    If Arr(I).Contains("AT") OrElse Arr(I).Contains("BAZ") Then
                        If getFixName Is Nothing Then
                            getProjectName = Arr(I)
                        Else
                            ' Hier muß versucht werden, die lfd Nr zu extrahieren und alles andere zu ignorieren
                            Arr = Arr(I).Split("-")
                            ' With getFixName "P", the segment "BAZ-12-A-B" splits into 4 parts
                            ' and gives "P12". A segment with fewer than 4 parts gives "P1".
                            If Arr.GetUpperBound(0) >= 3 Then
                                getProjectName = getFixName & Arr(1)
                            Else
                                getProjectName = getFixName & "1"
                            End If

                        End If
                        ' Only the first match from the end is used, so overwriting Arr above does
                        ' no harm to the loop.
                        Exit For
                    End If
                End If
            Next
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns the first existing file among rootPath, its WkzBearb folder and its DxfSpzCfg
    ''' folder, or an empty string if none exists. rootPath is joined without a separator, so it
    ''' must end in a backslash, as in "C:\Cfg\" plus "a.ini".
    ''' </summary>
    Private Function getPathMdlIniFile(ByVal rootPath As String, ByVal fileName As String) As String
        getPathMdlIniFile = ""
        Try
            If File.Exists(rootPath & fileName) Then
                getPathMdlIniFile = rootPath & fileName
            ElseIf File.Exists(rootPath & "WkzBearb\" & fileName) Then
                getPathMdlIniFile = rootPath & "WkzBearb\" & fileName
            ElseIf File.Exists(rootPath & "DxfSpzCfg\" & fileName) Then
                getPathMdlIniFile = rootPath & "DxfSpzCfg\" & fileName
            End If
        Catch
        End Try
    End Function

End Class
