Imports System.Data.OleDb
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports ProjNetMain

Partial Public Class clsCommWithPLC

    ''' <summary>
    ''' Single channel to the PLC. When its construction fails it stays Nothing: Add_Connection and
    ''' Close_Connection then do nothing, and the read and write methods fall into their Catch and
    ''' report False.
    ''' </summary>
    Private WithEvents cAds As clsADS

    ''' <summary>
    ''' Scratch set rebuilt by each write helper: it is cloned from the source schema, filled with
    ''' the selected rows plus padding, and then serialized to the PLC.
    ''' </summary>
    Private dsProddataPLC As DataSet
    ''' <summary>
    ''' Adapter for WriteDBTableToPLC's query; each call creates a new one and keeps it in this
    ''' field.
    ''' </summary>
    Private adapt_dsProddataPLC As OleDbDataAdapter

    ''' <summary>
    ''' Receives query results for the database-to-PLC helpers; it is cleared before each fill so
    ''' that results of an earlier query don't mix in.
    ''' </summary>
    Private dsTmp As DataSet = New DataSet()
    Private adapt_dsTmp As OleDbDataAdapter

    Private loc_appPath As String
    ''' <summary>
    ''' Built in the constructor as the application folder followed by \system\prog.mdb. Here it is
    ''' only tested for being non-empty as a precondition of the Set_ handlers, while all database
    ''' work uses the connection carried in clsCommData.
    ''' </summary>
    Private loc_prodDBPath As String


    ''' <summary>
    ''' An empty appPath falls back to the executable's folder, so the database path becomes that
    ''' folder followed by \system\prog.mdb. Any failure is shown through ShowHint instead of being
    ''' thrown to the caller.
    ''' </summary>
    Public Sub New(Optional appPath As String = "")

        Try
            If appPath.Length = 0 Then
                loc_appPath = Application.StartupPath
            Else
                loc_appPath = appPath
            End If
            loc_prodDBPath = loc_appPath & "\system\prog.mdb"

            Try
                ' A failing PLC client leaves cAds as Nothing instead of aborting construction;
                ' the object is still created, and its PLC calls then fail quietly.
                cAds = New clsADS("", 0, "", False)
            Catch
                cAds = Nothing
            End Try

            dsProddataPLC = New DataSet()
            ' The set's name becomes the XML root element, matching the /dataentry path used for
            ' struct writes.
            dsProddataPLC.DataSetName = "dataentry"
        Catch ex As Exception
            ShowHint(ex.Message, "Init clsCommWithPLC", "Message from internal function:", True)
        End Try


    End Sub

    ''' <summary>
    ''' Derives the full PLC symbol name from plcVarNameStructBase according to connectType and
    ''' registers it with cAds. The name is stored back into the passed object, so the caller sees
    ''' the final symbol name afterwards. Example with base .X: type 1 gives .X.bRes, type 2 gives
    ''' .X.bTrig, type 9 gives .X, and any other type gives .X.bReq, or .X for a VB6 connection.
    ''' Errors are swallowed.
    ''' </summary>
    Public Sub Add_Connection(ByRef cAdsConnection As cAdsConnection)

        Try
            If Not cAds Is Nothing Then
                With cAdsConnection
                    Select Case .connectType
                        Case 9
                            cAdsConnection.plcVarName = cAdsConnection.plcVarNameStructBase
                        Case 3
                            ' Type 3 appends whatever plcVarName currently holds, so the field
                            ' must contain only the suffix when this runs; a second call would
                            ' prepend the base again.
                            cAdsConnection.plcVarName = cAdsConnection.plcVarNameStructBase & cAdsConnection.plcVarName
                        Case 2
                            cAdsConnection.plcVarName = cAdsConnection.plcVarNameStructBase & ".bTrig"
                        Case 1
                            cAdsConnection.plcVarName = cAdsConnection.plcVarNameStructBase & ".bRes"
                        Case Else
                            If Not cAdsConnection.bWithVB6Comm Then
                                cAdsConnection.plcVarName = cAdsConnection.plcVarNameStructBase & ".bReq"
                            Else
                                cAdsConnection.plcVarName = cAdsConnection.plcVarNameStructBase
                            End If
                    End Select

                    ' When a callback is set, the overload taking it is used; otherwise the
                    ' showMsgBox flag is passed.
                    If cAdsConnection.updateCallBack Is Nothing Then
                        cAds.addConnect(cAdsConnection.plcVarName, cAdsConnection.connectID, cAdsConnection.updateHdl, cAdsConnection.resName, cAdsConnection.showMsgBox)
                    Else
                        cAds.addConnect(cAdsConnection.plcVarName, cAdsConnection.connectID, cAdsConnection.updateHdl, cAdsConnection.resName, cAdsConnection.updateCallBack)
                    End If

                End With
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Closes every connection held by cAds; errors are ignored.
    ''' </summary>
    Public Sub Close_Connection()

        Try
            If Not cAds Is Nothing Then
                cAds.close()
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Closes only the connections registered under resName; errors are ignored.
    ''' </summary>
    Public Sub Close_Connection(resName As String)

        Try
            If Not cAds Is Nothing Then
                cAds.close(resName)
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Handles a bar-finished request. It reads the lot and bar from the PLC, marks the bar done in
    ''' the database and drops it from the local list, optionally notifies the P_Unilink symbols,
    ''' purges short unacknowledged bars, runs the post-data callback, and rewrites the list and its
    ''' progress text. Returns set_BarReady's code, or 0 when the PLC supplied no lot or bar.
    ''' </summary>
    Public Function Set_PVCDeleteBar(cCommData As clsCommData, plcConnect As cAdsConnection) As Integer

        Dim iRet As Integer = 0

        Try
            If loc_prodDBPath.Length > 0 And Not cCommData Is Nothing Then

                With cCommData

                    Dim loc_losName As String = ""
                    Dim loc_stabNr As Long = 0

                    ' VB6-layout PLCs publish the lot and bar as global symbols (leading dot, no
                    ' struct); the newer layout places them under the connection's struct base.
                    ' ReadVarFromPLC picks the read type from the current value, so the initial
                    ' empty string and 0 decide how the symbols are read.
                    If .bWithVB6Comm Then
                        ReadVarFromPLC(".LosName", loc_losName)
                        ReadVarFromPLC(".StabNr", loc_stabNr)
                    Else
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".LosName", loc_losName)
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".StabNr", loc_stabNr)
                    End If

                    ' Both values must be present. A failed read leaves the initial empty string
                    ' or 0, and then nothing else happens.
                    If loc_losName.Length > 0 And loc_stabNr > 0 Then

                        '*** Unilink Handshake ist Stahl/PVC übergreifend ***
                        iRet = set_BarReady(cCommData, loc_losName, loc_stabNr)

                        ' Only mode 1 sends the bar to P_Unilink.Delete; any other mode skips the
                        ' notification.
                        Select Case .iModeExtLoadingSoft
                            Case 1
                                writeToUnilink(COM_FUNCTIONNUMBER.UL_COMFUNC_BARDONE, losname:=loc_losName, stabNr:=loc_stabNr)
                        End Select

                        ' Purging short bars is tied to acknowledged-only mode. Their local rows
                        ' stay in the list, but because they have no BarInput, the
                        ' acknowledged-only filter keeps them out of the PLC write that follows.
                        If .bWriteOnlyAcknowledgedBar Then delete_EmptyBars(cCommData)

                        ' The callback runs after the database update and before the PLC write,
                        ' whether or not any local row changed.
                        If Not .postDataFunc Is Nothing Then .postDataFunc(loc_losName, loc_stabNr)

                        ' Unlike the move handler, a result of 1 (database updated, no local row
                        ' matched) also triggers the rewrite.
                        If iRet >= 1 Then
                            If .bWithVB6Comm Then
                                writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            Else
                                writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            End If
                        End If

                        ' Progress info is sent only in acknowledged-only mode with a message
                        ' symbol configured. msgPlcVarName has no default value, so an unset one
                        ' throws at its Length; this inner Try keeps that from reaching the outer
                        ' handler and the return value.
                        Try
                            If plcConnect.msgPlcVarName.Length > 0 Then
                                If .bWriteOnlyAcknowledgedBar Then
                                    set_QuitBarInfo(cCommData, cCommData.dsListe, plcConnect.msgPlcVarName)

                                End If
                            End If
                        Catch

                        End Try

                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_PVCDeleteBar (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Handles a move or cancel request for a PVC bar. Function IDs 11, 12 and 13 go to
    ''' CancelDelete_PVCBarFromDB with that ID; any other ID moves the bar behind all others with
    ''' Move_PVCBarToEnd. Returns the helper's code (0, -1, 1 or 2), or 0 when the PLC supplied no
    ''' lot or bar.
    ''' </summary>
    Public Function Set_PVCMoveBar(cCommData As clsCommData, plcConnect As cAdsConnection) As Integer

        Dim iRet As Integer = 0

        Try
            If loc_prodDBPath.Length > 0 And Not cCommData Is Nothing Then

                With cCommData

                    Dim loc_losName As String = ""
                    Dim loc_stabNr As Long = 0

                    ' The VB6 layout uses separate MoveProd globals for this request, distinct
                    ' from the ones the bar-finished handler reads.
                    If .bWithVB6Comm Then
                        ReadVarFromPLC(".MoveProdLosName", loc_losName)
                        ReadVarFromPLC(".MoveProdStabNr", loc_stabNr)
                    Else
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".LosName", loc_losName)
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".StabNr", loc_stabNr)
                    End If

                    If loc_losName.Length > 0 And loc_stabNr > 0 Then

                        Select Case plcConnect.specialFuncID
                            Case 11, 12, 13
                                iRet = CancelDelete_PVCBarFromDB(plcConnect.specialFuncID, cCommData, loc_losName, loc_stabNr)
                            Case Else
                                iRet = Move_PVCBarToEnd(cCommData, loc_losName, loc_stabNr)
                        End Select

                        If Not .postDataFunc Is Nothing Then .postDataFunc(loc_losName, loc_stabNr)

                        ' Only 2 (local rows changed) triggers a rewrite; 1 means the database
                        ' changed but no local row matched.
                        If iRet > 1 Then
                            If .bWithVB6Comm Then
                                writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            Else
                                writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            End If
                        End If

                        Try
                            If plcConnect.msgPlcVarName.Length > 0 Then
                                If .bWriteOnlyAcknowledgedBar Then
                                    set_QuitBarInfo(cCommData, cCommData.dsListe, plcConnect.msgPlcVarName)

                                End If
                            End If
                        Catch

                        End Try

                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_PVCMoveBar (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Sends a PVC bar to the end of the order by giving it ID MAX(ID)+1, or deletes it when its
    ''' parts add up to less than 9. Example: with the highest StabDaten ID at 41, the bar gets 42,
    ''' its Fertig and Stornierung are cleared and Freigabe is stamped with the current time.
    ''' Returns 0 for a non-PVC set or a database error, -1 when the bar has no joined parts or the
    ''' change fails, 1 after the database change, and 2 when local rows were also updated or
    ''' removed.
    ''' </summary>
    Public Function Move_PVCBarToEnd(cCommData As clsCommData, losName As String, stabNr As Long) As Integer

        Dim iRet As Integer = 0

        Try
            Dim cmd As OleDbCommand = New OleDbCommand
            Dim dataReader As OleDbDataReader
            Dim maxIDNr As Long
            Dim bDelBar As Boolean = False

            Try
                ' The connection is opened here and closed in the Finally below. One retry after
                ' 10 ms covers a brief failure; a second failure throws to the outer Catch.
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try

                cmd.Connection = cCommData.connDatabase

                ' Only the PVC list is handled; for any other DataSetName nothing changes and 0 is
                ' returned.
                If cCommData.ds.DataSetName = "PVC" Then
                    '*** PVC Stäbe unter 9m immer löschen ***
                    Try
                        cmd.CommandText = "SELECT StabDaten.LosName, StabDaten.StabNr, Sum(TeileDaten.TeileLaenge) AS SummeVonTeileLaenge" & _
                                          " From StabDaten INNER Join TeileDaten On (StabDaten.StabNr = TeileDaten.StabNr) And (StabDaten.LosName = TeileDaten.LosName)" & _
                                          " Where (((StabDaten.LosName)=?) And ((StabDaten.StabNr)=" & stabNr & "))" & _
                                          " Group By StabDaten.LosName, StabDaten.StabNr; "
                        ' The lot name is bound as a parameter, while the bar number is a Long and
                        ' goes into the SQL text directly.
                        setSqlParams(cmd, losName)

                        dataReader = cmd.ExecuteReader()
                        If dataReader.HasRows Then

                            Dim pvcRestlaenge As Double

                            dataReader.Read()
                            Try
                                ' A sum that can't be read as a number becomes 1000, which keeps
                                ' the bar instead of deleting it.
                                pvcRestlaenge = CDbl(dataReader("SummeVonTeileLaenge").ToString)
                            Catch ex As Exception
                                pvcRestlaenge = 1000
                            End Try

                            dataReader.Close()

                            cmd.CommandText = "SELECT MAX(ID) AS MaxID from StabDaten;"
                            setSqlParams(cmd)
                            dataReader = cmd.ExecuteReader()

                            Try
                                dataReader.Read()
                                ' One above the largest ID sorts the bar after every existing row
                                ' in ID order.
                                maxIDNr = CLng(dataReader("MaxID").ToString) + 1
                                dataReader.Close()

                                If pvcRestlaenge < 9 Then

                                    cmd.CommandText = "DELETE FROM StabDaten WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"
                                    bDelBar = True

                                Else
                                    ' In acknowledged-only mode BarInput is cleared too, so the
                                    ' moved bar has to be acknowledged again before it appears in
                                    ' the PLC list.
                                    If cCommData.bWriteOnlyAcknowledgedBar Then
                                        cmd.CommandText = "UPDATE StabDaten SET ID=" & maxIDNr & ", BarInput=Null, Fertig=Null, Stornierung=Null, Freigabe='" & Now() &
                                                          "' WHERE (([StabDaten]![LosName]=?) AND ([StabDaten]![StabNr]=" & stabNr & "));"
                                    Else
                                        cmd.CommandText = "UPDATE StabDaten SET ID=" & maxIDNr & ", Fertig=Null, Stornierung=Null, Freigabe='" & Now() &
                                                          "' WHERE (([StabDaten]![LosName]=?) AND ([StabDaten]![StabNr]=" & stabNr & "));"
                                    End If
                                End If
                                ' Both the DELETE and the UPDATE texts have a single ? for the lot
                                ' name.
                                setSqlParams(cmd, losName)
                                cmd.ExecuteNonQuery()
                                iRet = 1
                            Catch ex As Exception
                                iRet = -1
                            End Try

                        Else
                            iRet = -1
                        End If
                        dataReader.Close()

                    Catch

                    End Try

                End If
            Catch ex As Exception
                ShowHint(ex.Message, "move_PVCBarToEnd (1)", "Message from internal function:", True)
            Finally
                cCommData.connDatabase.Close()
            End Try

            If iRet = 1 Then

                ' Local rows are matched by lot and bar; quotes in the lot name are doubled so the
                ' filter expression stays valid.
                Dim rowsSelect As DataRow() = cCommData.ds.Tables(cCommData.dsListe).Select("LosName='" & losName.Replace("'", "''") & "'AND StabNr=" & stabNr)
                Dim count_i As Integer
                ' count_i is read after the loop. With no matching rows the loop doesn't run and
                ' count_i stays 0; with one row it ends at 1. So 2 is returned only when a local
                ' row was changed or removed.
                For count_i = 0 To rowsSelect.GetUpperBound(0)
                    If bDelBar Then
                        cCommData.ds.Tables(cCommData.dsListe).Rows.Remove(rowsSelect(count_i))
                        Continue For
                    End If
                    ' The local list carries the joined column StabDaten.ID. It is set to the new
                    ' database ID so that sorting by it places the bar last locally as well.
                    rowsSelect(count_i)("StabDaten.ID") = maxIDNr
                    ' A failure to clear BarInput is ignored so that the remaining rows are still
                    ' updated.
                    Try
                        rowsSelect(count_i)("BarInput") = ""
                    Catch

                    End Try
                Next
                If count_i > 0 Then iRet = 2
            End If
        Catch ex As Exception
            ShowHint(ex.Message, "move_PVCBarToEnd (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Cancels, completes or deletes a PVC bar according to delBarFunc. 12 deletes it outright. 13
    ''' deletes it when its parts add up to less than 9 and otherwise stamps Fertig. 11 and any
    ''' other value delete below 9 and otherwise stamp Stornierung. Each update clears the other two
    ''' status columns. Return codes follow Move_PVCBarToEnd: -1 for missing parts or a failed
    ''' command, 1 for a database change only, 2 with local rows removed.
    ''' </summary>
    Public Function CancelDelete_PVCBarFromDB(delBarFunc As Integer, cCommData As clsCommData, losName As String, stabNr As Long) As Integer

        Dim iRet As Integer = 0

        Try
            Dim cmd As OleDbCommand = New OleDbCommand
            Dim dataReader As OleDbDataReader

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try

                cmd.Connection = cCommData.connDatabase

                If cCommData.ds.DataSetName = "PVC" Then
                    Try
                        cmd.CommandText = "SELECT StabDaten.LosName, StabDaten.StabNr, Sum(TeileDaten.TeileLaenge) AS SummeVonTeileLaenge" & _
                                          " From StabDaten INNER Join TeileDaten On (StabDaten.StabNr = TeileDaten.StabNr) And (StabDaten.LosName = TeileDaten.LosName)" & _
                                          " Where (((StabDaten.LosName)=?) And ((StabDaten.StabNr)=" & stabNr & "))" & _
                                          " Group By StabDaten.LosName, StabDaten.StabNr; "
                        setSqlParams(cmd, losName)

                        dataReader = cmd.ExecuteReader()
                        ' The sum is read for every function, including 12. A bar without joined
                        ' parts gives -1 and stays untouched in every mode.
                        If dataReader.HasRows Then

                            Dim pvcRestlaenge As Double

                            dataReader.Read()
                            Try
                                pvcRestlaenge = CDbl(dataReader("SummeVonTeileLaenge").ToString)
                            Catch ex As Exception
                                pvcRestlaenge = 1000
                            End Try
                            dataReader.Close()

                            Try

                                ' Example: for a bar whose parts total 12, function 13 stamps
                                ' Fertig and function 11 stamps Stornierung. At a total of 5, both
                                ' delete it, and function 12 deletes it at any length.
                                Select Case delBarFunc
                                    Case 12
                                        cmd.CommandText = "DELETE FROM StabDaten WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"

                                    Case 13
                                        If pvcRestlaenge < 9 Then
                                            cmd.CommandText = "DELETE FROM StabDaten WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"

                                        Else
                                            If cCommData.bWriteOnlyAcknowledgedBar Then
                                                cmd.CommandText = "UPDATE StabDaten SET BarInput=Null, Stornierung=Null, Freigabe=Null, Fertig='" & Now() & "' WHERE (([StabDaten]![LosName]=?) AND ([StabDaten]![StabNr]=" & stabNr & "));"
                                            Else
                                                cmd.CommandText = "UPDATE StabDaten SET Stornierung=Null, Freigabe=Null, Fertig='" & Now() & "' WHERE (([StabDaten]![LosName]=?) AND ([StabDaten]![StabNr]=" & stabNr & "));"
                                            End If
                                        End If

                                    Case Else
                                        If pvcRestlaenge < 9 Then
                                            cmd.CommandText = "DELETE FROM StabDaten WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"

                                        Else
                                            If cCommData.bWriteOnlyAcknowledgedBar Then
                                                cmd.CommandText = "UPDATE StabDaten SET BarInput=Null, Fertig=Null, Freigabe=Null, Stornierung='" & Now() & "' WHERE (([StabDaten]![LosName]=?) AND ([StabDaten]![StabNr]=" & stabNr & "));"
                                            Else
                                                cmd.CommandText = "UPDATE StabDaten SET Fertig=Null, Freigabe=Null, Stornierung='" & Now() & "' WHERE (([StabDaten]![LosName]=?) AND ([StabDaten]![StabNr]=" & stabNr & "));"
                                            End If
                                        End If

                                End Select
                                setSqlParams(cmd, losName)
                                cmd.ExecuteNonQuery()
                                iRet = 1
                            Catch ex As Exception
                                iRet = -1
                            End Try

                        Else
                            iRet = -1
                        End If
                        dataReader.Close()

                    Catch

                    End Try

                End If

            Catch ex As Exception
                ShowHint(ex.Message, "delete_PVCBarFromDB (1)", "Message from internal function:", True)
            Finally
                cCommData.connDatabase.Close()
            End Try

            ' Removal follows deletes and status updates alike. count_i after the loop decides
            ' between 1 and 2 in the same way as in Move_PVCBarToEnd.
            If iRet = 1 Then

                Dim rowsSelect As DataRow() = cCommData.ds.Tables(cCommData.dsListe).Select("LosName='" & losName.Replace("'", "''") & "'AND StabNr=" & stabNr)
                Dim count_i As Integer
                For count_i = 0 To rowsSelect.GetUpperBound(0)
                    Try
                        ' The row is taken out of the table, so neither the PLC writes nor loops
                        ' over all rows meet it.
                        cCommData.ds.Tables(cCommData.dsListe).Rows.Remove(rowsSelect(count_i))
                    Catch

                    End Try
                Next
                If count_i > 0 Then iRet = 2
            End If
        Catch ex As Exception
            ShowHint(ex.Message, "delete_PVCBarFromDB (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Reads a lot name and the TeileNr symbol and passes that number to set_BarReady as the bar
    ''' number, so the database rows affected are those whose StabNr equals the value read. The list
    ''' is rewritten with the acknowledged-only setting from cCommData.
    ''' </summary>
    Public Function Set_PVCReadyBarOverPiece(cCommData As clsCommData, plcConnect As cAdsConnection, markString As String) As Integer

        Dim iRet As Integer = 0

        Try
            If loc_prodDBPath.Length > 0 And Not cCommData Is Nothing Then

                With cCommData

                    Dim loc_losName As String = ""
                    Dim loc_teileNr As Integer = 0

                    If .bWithVB6Comm Then
                        ReadVarFromPLC(".LosName", loc_losName)
                        ReadVarFromPLC(".TeileNr", loc_teileNr)
                    Else
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".LosName", loc_losName)
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".TeileNr", loc_teileNr)
                    End If

                    If loc_losName.Length > 0 And loc_teileNr > 0 Then

                        iRet = set_BarReady(cCommData, loc_losName, loc_teileNr)

                        ' The list is rewritten only when local rows were removed (2).
                        If iRet > 1 Then
                            If .bWithVB6Comm Then
                                writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            Else
                                writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            End If
                        End If
                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_PVCReadyBarPiece (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Marks a single part done through mark_Piece, which stores markString followed by the current
    ''' time in TeileDaten.Fertig and removes the part's local rows. The rewrite that follows passes
    ''' no acknowledged-only flag, so every remaining row can go into the PLC list.
    ''' </summary>
    Public Function Set_PVCReadyPiece(cCommData As clsCommData, plcConnect As cAdsConnection, markString As String) As Integer

        Dim iRet As Integer = 0

        Try
            If loc_prodDBPath.Length > 0 And Not cCommData Is Nothing Then

                With cCommData

                    Dim loc_losName As String = ""
                    Dim loc_teileNr As Integer = 0

                    If .bWithVB6Comm Then
                        ReadVarFromPLC(".LosName", loc_losName)
                        ReadVarFromPLC(".TeileNr", loc_teileNr)
                    Else
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".LosName", loc_losName)
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".TeileNr", loc_teileNr)
                    End If

                    If loc_losName.Length > 0 And loc_teileNr > 0 Then

                        iRet = mark_Piece(cCommData, loc_losName, loc_teileNr, markString)

                        ' As with the other handlers, 1 means the database was updated but no
                        ' local row matched, so there is nothing new to send.
                        If iRet > 1 Then
                            If .bWithVB6Comm Then
                                writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize)
                            Else
                                writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize)
                            End If
                        End If
                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_PVCReadyPiece (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Follows the bar-finished flow without the external notification, purge, callback and
    ''' progress text. set_BarReady stamps Fertig on the steel bar and its parts, using the set name
    ''' as table prefix; the list is then rewritten without the acknowledged-only filter when local
    ''' rows were removed. iRet starts at the Integer default of 0.
    ''' </summary>
    Public Function Set_SteelDeleteBar(cCommData As clsCommData, plcConnect As cAdsConnection) As Integer

        Dim iRet As Integer

        Try
            If loc_prodDBPath.Length > 0 And Not cCommData Is Nothing Then

                With cCommData

                    Dim loc_losName As String = ""
                    Dim loc_stabNr As Long = 0

                    ' The VB6 layout reads separate steel globals whose names end in Stahl.
                    If .bWithVB6Comm Then
                        ReadVarFromPLC(".LosNameStahl", loc_losName)
                        ReadVarFromPLC(".StabNrStahl", loc_stabNr)
                    Else
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".LosName", loc_losName)
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".StabNr", loc_stabNr)
                    End If

                    If loc_losName.Length > 0 And loc_stabNr > 0 Then

                        iRet = set_BarReady(cCommData, loc_losName, loc_stabNr)

                        If iRet > 1 Then
                            If .bWithVB6Comm Then
                                writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize)
                            Else
                                writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize)
                            End If
                        End If
                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_SteelDeleteBar (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Steel counterpart of Set_PVCReadyPiece. In the VB6 layout the lot and part come from the
    ''' deleteTeilStahl globals. A mark beginning with Cutted is later reset by recall_SteelBars
    ''' once the part carries a Freigabe.
    ''' </summary>
    Public Function Set_SteelReadyPiece(cCommData As clsCommData, plcConnect As cAdsConnection, markString As String) As Integer

        Dim iRet As Integer = 0

        Try
            If loc_prodDBPath.Length > 0 And Not cCommData Is Nothing Then

                With cCommData

                    Dim loc_losName As String = ""
                    Dim loc_teileNr As Integer = 0

                    If .bWithVB6Comm Then
                        ReadVarFromPLC(".deleteTeilStahlLosName", loc_losName)
                        ReadVarFromPLC(".deleteTeilStahlTeileNr", loc_teileNr)
                    Else
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".LosName", loc_losName)
                        ReadVarFromPLC(plcConnect.plcVarNameStructBase & ".TeileNr", loc_teileNr)
                    End If

                    If loc_losName.Length > 0 And loc_teileNr > 0 Then

                        iRet = mark_Piece(cCommData, loc_losName, loc_teileNr, markString)

                        If iRet > 1 Then
                            If .bWithVB6Comm Then
                                writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize)
                            Else
                                writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize)
                            End If
                        End If
                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_SteelReadyPiece (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Toggles acknowledgement of a bar in the list. With selectIndex, that row is used: an empty
    ''' BarInput receives the current time, and a filled one is cleared because bar_ID stays empty.
    ''' Without selectIndex, the first unacknowledged row in list order is acknowledged. set_BarQuit
    ''' also moves the bar in ID order so that acknowledged bars come before open ones.
    ''' </summary>
    Public Function Set_QuitBar(cCommData As clsCommData, plcConnect As cAdsConnection, Optional selectIndex As Integer = -1) As Integer

        Dim iRet As Integer = 0

        Try
            If Not cCommData Is Nothing Then
                Dim bar_ID As String = ""
                Dim loc_losName As String = ""
                Dim loc_stabNr As Long = 0

                With cCommData

                    ' An empty list does nothing and returns 0. A selectIndex outside the rows
                    ' throws and is reported through ShowHint.
                    If .ds.Tables(.dsListe).Rows.Count > 0 Then
                        If selectIndex >= 0 Then
                            loc_losName = .ds.Tables(.dsListe).Rows(selectIndex)("LosName").ToString.Trim
                            ' The trimmed text is converted to Long implicitly; a non-numeric
                            ' StabNr throws to the outer Catch.
                            loc_stabNr = .ds.Tables(.dsListe).Rows(selectIndex)("StabNr").ToString.Trim
                            If .ds.Tables(.dsListe).Rows(selectIndex)("BarInput").ToString.Trim.Length = 0 Then
                                bar_ID = Now.ToString
                            End If
                        Else
                            For count_i = 0 To .ds.Tables(.dsListe).Rows.Count - 1
                                If .ds.Tables(.dsListe).Rows(count_i)("BarInput").ToString.Trim.Length = 0 Then
                                    loc_losName = .ds.Tables(.dsListe).Rows(count_i)("LosName").ToString.Trim
                                    loc_stabNr = .ds.Tables(.dsListe).Rows(count_i)("StabNr").ToString.Trim
                                    bar_ID = Now.ToString
                                    Exit For
                                End If
                            Next
                        End If

                        If loc_losName.Length > 0 And loc_stabNr > 0 Then

                            iRet = set_BarQuit(cCommData, loc_losName, loc_stabNr, bar_ID)

                            Select Case .iModeExtLoadingSoft
                                ' The external notification happens only for a new
                                ' acknowledgement, not when one is withdrawn.
                                Case 1 : If bar_ID.Length > 0 Then writeToUnilink(COM_FUNCTIONNUMBER.UL_COMFUNC_QUITBARINPUT, losname:=loc_losName, stabNr:=loc_stabNr)
                            End Select

                            If iRet > 1 Then
                                If .bWithVB6Comm Then
                                    writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                                Else
                                    writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                                End If
                            End If

                            ' Any non-zero code counts as True here, so the progress info is
                            ' refreshed even when no local row matched. Unlike the bar handlers,
                            ' this needs only a message symbol and not acknowledged-only mode.
                            If iRet Then
                                If plcConnect.msgPlcVarName.Length > 0 Then set_QuitBarInfo(cCommData, .dsListe, plcConnect.msgPlcVarName)
                            End If

                        End If

                    End If

                End With

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "Set_QuitBar (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Reads the BasePosMode value. Mode 1 first runs the steel synchronisation; then, for any
    ''' mode, recall_SteelBars reopens steel bars and parts. Returns the mode read, or 0 when the
    ''' read fails or throws.
    ''' </summary>
    Public Function Get_BasePos(cCommData As clsCommData, plcConnect As cAdsConnection) As Integer

        Dim iRet As Integer = 0

        Try
            With plcConnect
                Dim bResetHelpVar As Integer

                If .bWithVB6Comm Then
                    ' VB6 layout: a global named prevStringStructVar followed by BasePosMode.
                    ' Newer layout: a member of the connection's full plcVarName rather than its
                    ' struct base.
                    ReadVarFromPLC("." & .prevStringStructVar & "BasePosMode", bResetHelpVar)
                Else
                    ReadVarFromPLC(plcConnect.plcVarName & ".BasePosMode", bResetHelpVar)
                End If

                iRet = bResetHelpVar
                If bResetHelpVar = 1 Then synchronize_SteelToPvc(cCommData)

                recall_SteelBars(cCommData)

            End With

        Catch

        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Only caseVar 1 does anything. It forwards funcNo and writeVal to writeToUnilink, where
    ''' writeVal becomes the Boolean state argument; for example UL_COMFUNC_LOADINGCHANGED with True
    ''' sets P_Unilink.ChgLoadingState if that flag reads False. Any other caseVar, or an exception,
    ''' returns 0.
    ''' </summary>
    Public Function WriteModeSignals(cCommData As clsCommData, plcConnect As cAdsConnection, caseVar As Integer, funcNo As Integer, writeVal As Object) As Integer

        Dim iRet As Integer = 0

        Try
            Select Case caseVar
                Case 1
                    iRet = writeToUnilink(funcNo, writeVal)

            End Select

        Catch

        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Writes a value to a PLC symbol that is either a struct with value, err, errText and bReq
    ''' members or a plain variable. A successful write of 0 to .err identifies the struct form and
    ''' clears the previous error text; if that write fails, the symbol is treated as plain. Returns
    ''' True only when the value itself was accepted.
    ''' </summary>
    Public Function WriteVarToPLC(plcVarName As String, value As Object, Optional withReq As Boolean = False, Optional errStr As String = "Err: %ld") As Boolean

        Dim bRet As Boolean
        Dim bAdr As Boolean
        Dim lret As Long

        Try
            bRet = False

            If cAds.WriteToPLC(plcVarName & ".err", 0, False) = 0 Then
                cAds.WriteToPLC(plcVarName & ".errText", "", False)
                bAdr = True
            Else
                bAdr = False
            End If

            ' Handshake: bReq is dropped, the value is written, and bReq is raised only after the
            ' value write returned 0, so a request is raised only for a value that was actually
            ' written.
            If withReq Then
                lret = cAds.WriteToPLC(plcVarName & ".bReq", False, False)
                If lret = 0 Then
                    lret = cAds.WriteToPLC(plcVarName & ".value", value, False)
                    If lret = 0 Then
                        cAds.WriteToPLC(plcVarName & ".bReq", True, False)
                        bRet = True
                    End If
                End If

                If bAdr AndAlso Not bRet Then
                    cAds.WriteToPLC(plcVarName & ".err", lret, False)
                    ' Each %ld in errStr is replaced by the return code; for example, the default
                    ' Err: %ld with code 7 becomes Err: 7.
                    cAds.WriteToPLC(plcVarName & ".errText", Replace(errStr, "%ld", lret.ToString, 1), False)
                End If

            Else
                If bAdr Then
                    ' Struct without handshake: the value goes to the .Value member, and a failure
                    ' is reported into err and errText.
                    lret = cAds.WriteToPLC(plcVarName & ".Value", value, False)
                    If lret = 0 Then
                        bRet = True
                    Else
                        If bAdr Then
                            cAds.WriteToPLC(plcVarName & ".err", lret, False)
                            cAds.WriteToPLC(plcVarName & ".errText", Replace(errStr, "%ld", lret.ToString, 1), False)
                        End If
                    End If
                Else
                    ' Plain symbol: the value is written directly, and there are no error members
                    ' to report into.
                    If cAds.WriteToPLC(plcVarName, value, False) = 0 Then
                        bRet = True
                    End If
                End If

            End If

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Reads a PLC symbol into value and chooses the read type from the runtime type of value on
    ''' entry, so the caller must pass an initialised variable. Nothing fails GetType and returns
    ''' False; a type other than Byte, Boolean, Integer, Long, Double or String leaves lRet at 1 and
    ''' returns False without reading.
    ''' </summary>
    Public Function ReadVarFromPLC(plcVarName As String, ByRef value As Object, Optional withQuit As Boolean = False) As Boolean

        Dim bRet As Boolean
        Dim lRet As Long = 1
        Dim zielTypvariable As String = ""
        Dim gelesen As Type

        Try
            bRet = False
            gelesen = value.GetType
            ' With withQuit, the .value member is read, and .bReq is cleared afterwards whether or
            ' not the read succeeded.
            If withQuit Then zielTypvariable = ".value"

            If gelesen Is GetType(Byte) Then
                Dim byteVar As Byte
                lRet = cAds.ReadFromPLC(plcVarName & zielTypvariable, byteVar, False)
                value = byteVar

            ElseIf gelesen Is GetType(Boolean) Then
                Dim boolVar As Boolean
                lRet = cAds.ReadFromPLC(plcVarName & zielTypvariable, boolVar, False)
                value = boolVar

            ElseIf gelesen Is GetType(Integer) Then
                Dim intVar As Integer
                lRet = cAds.ReadFromPLC(plcVarName & zielTypvariable, intVar, False)
                value = intVar

            ElseIf gelesen Is GetType(Long) Then
                Dim longVar As Integer
                lRet = cAds.ReadFromPLC(plcVarName & zielTypvariable, longVar, False)
                value = longVar

            ElseIf gelesen Is GetType(Double) Then
                Dim doubleVar As Double
                lRet = cAds.ReadFromPLC(plcVarName & zielTypvariable, doubleVar, False)
                value = doubleVar

            ElseIf gelesen Is GetType(String) Then
                Dim stringVar As String = ""
                lRet = cAds.ReadFromPLC(plcVarName & zielTypvariable, stringVar, False)
                value = stringVar
            End If

            If withQuit Then cAds.WriteToPLC(plcVarName & ".bReq", False, False)

            If lRet = 0 Then bRet = True

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes an XML fragment onto a PLC struct through cAds.writeXmlToSymbol; xmlPath names the
    ''' element whose children are mapped (default /dataentry, the root that writeToUnilink builds).
    ''' With withReq, bReq is dropped first and raised after the XML write whatever that write
    ''' returned. True requires the first bReq write and the XML write both to return 0.
    ''' </summary>
    Public Function WriteStructDataToPLC(plcVarName As String, xmlStr As String, Optional xmlPath As String = "/dataentry", Optional withReq As Boolean = True) As Boolean

        Dim bRet As Boolean

        Try
            bRet = False
            Dim lRet As Long
            If withReq Then
                If cAds.WriteToPLC(plcVarName & ".bReq", False, False) = 0 Then
                    lRet = cAds.writeXmlToSymbol(plcVarName, xmlStr, xmlPath, True)
                    cAds.WriteToPLC(plcVarName & ".bReq", True, False)
                    If lRet = 0 Then bRet = True
                End If
            Else
                lRet = cAds.writeXmlToSymbol(plcVarName, xmlStr, xmlPath, True)
                If lRet = 0 Then bRet = True
            End If

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Serialises a PLC struct into xmlStr. The result is True whenever the call doesn't throw, and
    ''' an exception also empties xmlStr.
    ''' </summary>
    Public Function ReadStructDataFromPLC(plcVarName As String, ByRef xmlStr As String) As Boolean

        Dim bRet As Boolean

        Try
            cAds.writeSymbolToXML(plcVarName, xmlStr, "")
            bRet = True

        Catch
            xmlStr = ""
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes the struct under plcVarName to xmlFilePath, passing xmlPath through. True whenever
    ''' the call doesn't throw.
    ''' </summary>
    Public Function ReadStructDataFromPLCToFile(plcVarName As String, xmlPath As String, xmlFilePath As String) As Boolean

        Dim bRet As Boolean

        Try
            cAds.writeSymbolToFile(plcVarName, xmlFilePath, xmlPath)
            bRet = True

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    Public Function WriteStructDatafileToPLC(twincatPort As Integer, plcVarName As String, ByRef xmlFile As String) As Boolean

        Dim bRet As Boolean

        Try
            bRet = False

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes a list in the struct layout whatever the connection's VB6 setting. The first
    ''' arraySize rows in the table's DefaultView sort order are sent and padded with blank rows
    ''' when fewer exist.
    ''' </summary>
    Public Function WriteDataSetToPLC(plcVarName As String, ds As DataSet, ByVal dsListe As String, Optional arraySize As Integer = 4, Optional onlyAckBars As Boolean = False) As Boolean

        Dim bRet As Boolean

        Try

            bRet = writeDataSetWithNewFmtToPLC(plcVarName, ds, dsListe, arraySize, onlyAckBars)

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes only when bCommDataSet is set and, unlike WriteProdDataSetToPLC, always in the struct
    ''' layout, with the acknowledged-only filter taken from cCommData.
    ''' </summary>
    Public Function WriteDataSetToPLC(cCommData As clsCommData) As Boolean

        Dim bRet As Boolean = False

        Try
            With cCommData
                If .bCommDataSet Then
                    bRet = writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                End If
            End With
        Catch

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Runs a query and sends up to arraySize of its rows. A named query takes priority over
    ''' queryStr, and an arraySize of 0 or less returns False without touching the database.
    ''' wrVB6array selects the global-array layout, which doesn't use plcVarName.
    ''' </summary>
    Public Function WriteProdDBQueryToPLC(plcVarName As String, conn As OleDbConnection, Optional queryName As String = "", Optional queryStr As String = "", Optional arraySize As Integer = 4, Optional wrVB6array As Boolean = False) As Boolean

        Dim bRet As Boolean = False

        Try
            If arraySize > 0 Then
                If wrVB6array Then
                    bRet = writeDBQueryWithOldFmtToPLC(conn, queryStr, queryName, arraySize)
                Else
                    bRet = writeDBQueryWithNewFmtToPLC(plcVarName, conn, queryStr, queryName, arraySize)
                End If
            End If

        Catch

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Sends an existing table in the chosen layout without the acknowledged-only filter; an
    ''' arraySize of 0 or less does nothing and returns False.
    ''' </summary>
    Public Function WriteProdDataSetToPLC(plcVarName As String, ds As DataSet, dsListe As String, Optional arraySize As Integer = 4, Optional wrVB6array As Boolean = False) As Boolean

        Dim bRet As Boolean = False

        Try
            If arraySize > 0 Then
                If Not wrVB6array Then
                    bRet = writeDataSetWithNewFmtToPLC(plcVarName, ds, dsListe, arraySize)
                Else
                    bRet = writeDataSetWithOldFmtToPLC(ds, dsListe, arraySize)
                End If
            End If

        Catch

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Layout and acknowledged-only filter come from cCommData. Nothing is written unless
    ''' bCommDataSet is set and arraySize is positive.
    ''' </summary>
    Public Function WriteProdDataSetToPLC(cCommData As clsCommData) As Boolean

        Dim bRet As Boolean = False

        Try
            If Not cCommData Is Nothing Then
                With cCommData
                    If .bCommDataSet Then
                        If .arraySize > 0 Then
                            If .bWithVB6Comm Then
                                bRet = writeDataSetWithOldFmtToPLC(.ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            Else
                                bRet = writeDataSetWithNewFmtToPLC(.plcVarName, .ds, .dsListe, .arraySize, .bWriteOnlyAcknowledgedBar)
                            End If
                        End If
                    End If
                End With
            End If

        Catch

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Publishes progress from the local list: the acknowledged count over the row count (for
    ''' example, 3 of 5 rows with BarInput set gives 3/5), plus the ProfilName of the first
    ''' unacknowledged row. The profile goes to the symbol named by replacing every Data in
    ''' plcVarName with NextProfil. Without plcVarName nothing is written and True is returned;
    ''' otherwise the result reflects only the count write.
    ''' </summary>
    Public Function WriteQuittedBarsToPLC(cCommData As clsCommData, Optional plcVarName As String = "") As Boolean

        Dim bRet As Boolean = False

        Try

            Dim disp_bar_Count As Integer = 0
            Dim dispProfilName As String = ""

            With cCommData

                If .ds.Tables(.dsListe).Rows.Count > 0 Then

                    For count_i = 0 To .ds.Tables(.dsListe).Rows.Count - 1
                        ' Rows with an empty BarInput are the open ones, and only the first one's
                        ' profile is kept.
                        If .ds.Tables(.dsListe).Rows(count_i)("BarInput").ToString.Trim.Length = 0 Then
                            If dispProfilName.Length = 0 Then dispProfilName = .ds.Tables(.dsListe).Rows(count_i)("ProfilName").ToString.Trim
                        Else
                            disp_bar_Count += 1
                        End If
                    Next

                End If

                If plcVarName.Length > 0 Then
                    bRet = WriteVarToPLC(plcVarName, disp_bar_Count & "/" & .ds.Tables(.dsListe).Rows.Count)
                    WriteVarToPLC(plcVarName.Replace("Data", "NextProfil"), dispProfilName)
                Else
                    bRet = True
                End If

            End With

        Catch

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Fills dsTmp with at most arrSize rows of the query into a table named after the PLC symbol
    ''' without its first character, then sends it in the struct layout. Query and fill errors are
    ''' swallowed and give False.
    ''' </summary>
    Private Function writeDBQueryWithNewFmtToPLC(plcVarName As String, conn As OleDbConnection, Optional queryStr As String = "", Optional queryName As String = "", Optional arrSize As Integer = 4) As Boolean

        Dim bRet As Boolean

        Try
            Dim selectString As String = ""
            ' Dropping the leading character turns a global symbol such as .Prod into a table name
            ' Prod, which becomes the XML element name of each row.
            Dim plcItemName As String = plcVarName.Substring(1)

            bRet = False

            If queryName.Length > 0 Then
                selectString = "SELECT * FROM " & queryName
            ElseIf queryStr.Length > 0 Then
                selectString = queryStr
            End If

            If selectString.Length > 0 Then
                dsTmp.Clear()
                Try
                    adapt_dsTmp = New OleDbDataAdapter(selectString, conn)
                    adapt_dsTmp.Fill(dsTmp, 0, arrSize, plcItemName)

                    bRet = writeDataSetWithNewFmtToPLC(plcVarName, dsTmp, plcItemName, arrSize)

                Catch
                End Try
            End If

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Global-array counterpart: the rows land in a table named Prod and go to
    ''' writeDataSetWithOldFmtToPLC, which picks its target globals from dsTmp's DataSetName.
    ''' </summary>
    Private Function writeDBQueryWithOldFmtToPLC(conn As OleDbConnection, Optional queryStr As String = "", Optional queryName As String = "", Optional arrSize As Integer = 4) As Boolean

        Dim bRet As Boolean

        Try
            Dim selectString As String = ""

            bRet = False

            If queryName.Length > 0 Then
                selectString = "SELECT * FROM " & queryName
            ElseIf queryStr.Length > 0 Then
                selectString = queryStr
            End If

            If selectString.Length > 0 Then
                dsTmp.Clear()
                Try
                    adapt_dsTmp = New OleDbDataAdapter(selectString, conn)
                    adapt_dsTmp.Fill(dsTmp, 0, arrSize, "Prod")

                    bRet = writeDataSetWithOldFmtToPLC(dsTmp, "Prod", arrSize)

                Catch
                End Try
            End If

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Sends a list to a PLC struct. bReq is dropped; a schema copy of ds named dataentry, with the
    ''' list table renamed to the symbol name without its first character, is filled with exactly
    ''' arrSize rows; an index attribute is added; the set is written to the .data member; and bReq
    ''' is raised only when that write returned 0.
    ''' </summary>
    Private Function writeDataSetWithNewFmtToPLC(plcVarName As String, ds As DataSet, dsL As String, Optional arrSize As Integer = 4, Optional onlyAckBars As Boolean = False) As Boolean

        Dim bRet As Boolean

        Try
            Dim iRowLoop As Integer
            Dim plcItemName As String = plcVarName.Substring(1)

            bRet = False

            Call cAds.WriteToPLC(plcVarName & ".bReq", False, False)

            dsProddataPLC.Clear()
            dsProddataPLC = ds.Clone
            dsProddataPLC.DataSetName = "dataentry"
            dsProddataPLC.Tables(dsL).TableName = plcItemName

            Dim dRows As DataRow()

            If onlyAckBars Then
                ' Rows come in the table's current DefaultView sort order. In acknowledged-only
                ' mode, rows whose BarInput is Null or empty are skipped.
                dRows = ds.Tables(dsL).Select("Not BarInput Is Null And BarInput <> ''", ds.Tables(dsL).DefaultView.Sort)
            Else
                dRows = ds.Tables(dsL).Select("", ds.Tables(dsL).DefaultView.Sort)
            End If

            ' Example with arrSize 4: two rows are imported and two blank rows appended; four or
            ' more rows import exactly the first four and need no padding.
            If dRows.Count < arrSize Then
                For iRowLoop = 0 To dRows.Count - 1
                    dsProddataPLC.Tables(plcItemName).ImportRow(dRows(iRowLoop))
                Next

                writeEmptyRowToDataTable(dsProddataPLC, dsProddataPLC.Tables(plcItemName).TableName, arrSize)
            Else
                For iRowLoop = 0 To arrSize - 1
                    dsProddataPLC.Tables(plcItemName).ImportRow(dRows(iRowLoop))
                Next
            End If

            ' Each row element is written with an index attribute taken from its key or its
            ' position.
            AddIndexAttributToDataTable(dsProddataPLC, plcItemName)

            If cAds.writeDataSet(plcVarName & ".data", dsProddataPLC, "", plcItemName) = 0 Then
                cAds.WriteToPLC(plcVarName & ".bReq", True, False)
                bRet = True
            End If


        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Sends a list in the VB6 global-array layout. Each known column goes to its own global array
    ''' as an XML block under Global., with one indexed element per row. A PVC set targets the plain
    ''' prod names and the .writeProdInput flag; any other set name selects the steel names and
    ''' .writeProdInput followed by that name. True is returned unless an exception occurs, whatever
    ''' the individual XML writes returned.
    ''' </summary>
    Private Function writeDataSetWithOldFmtToPLC(ds As DataSet, dsL As String, Optional arrSize As Integer = 4, Optional onlyAckBars As Boolean = False) As Boolean

        Dim bRet As Boolean

        Try
            Dim iRowLoop As Integer
            Dim xmlDataStr As New System.Text.StringBuilder()
            Dim plcItemName As String

            bRet = False

            Select Case ds.DataSetName
                Case "PVC" : plcItemName = ""
                Case Else : plcItemName = ds.DataSetName
            End Select

            ' The flag stays False for the whole time the arrays are rewritten and is set True
            ' only after the last column.
            cAds.WriteToPLC(".writeProdInput" & plcItemName, False, False)

            dsProddataPLC.Clear()
            dsProddataPLC = ds.Clone

            Dim dRows As DataRow()
            ' PVC lists sort by the joined Stabdaten.ID column and other lists by ID.
            Dim idSort As String = If(plcItemName.Length = 0, "Stabdaten.ID ASC, StabNr ASC", "ID ASC, StabNr ASC")
            If onlyAckBars Then
                ' In this layout an empty BarInput also counts as unacknowledged.
                dRows = ds.Tables(dsL).Select("Not BarInput Is Null And BarInput <> ''", idSort)
            Else
                dRows = ds.Tables(dsL).Select("", idSort)
            End If

            ' Padding and truncation to arrSize work as in the struct layout, but here the table
            ' keeps its original name.
            If dRows.Count < arrSize Then
                For iRowLoop = 0 To dRows.Count - 1
                    dsProddataPLC.Tables(dsL).ImportRow(dRows(iRowLoop))
                Next

                writeEmptyRowToDataTable(dsProddataPLC, dsProddataPLC.Tables(dsL).TableName, arrSize)
            Else
                For iRowLoop = 0 To arrSize - 1
                    dsProddataPLC.Tables(dsL).ImportRow(dRows(iRowLoop))
                Next
            End If


            With dsProddataPLC.Tables(dsL)
                For colLoop = 0 To .Columns.Count - 1
                    ' A new opening block is started for each column; for a column without a
                    ' mapping it is discarded when the builder is reset below.
                    xmlDataStr.Append("<dataentry><Global.>" & vbCrLf)

                    Dim globalColumnName As String

                    If plcItemName.Length > 0 Then
                        Select Case .Columns(colLoop).ColumnName.ToLower
                            Case "losname" : globalColumnName = "prodLosStahl"
                            Case "stabnr" : globalColumnName = "prodStabStahl"
                            Case "rohlaenge" : globalColumnName = "prodRohlaengeStahl"
                            Case "stahlname" : globalColumnName = "prodStahlName"
                            Case "rest" : globalColumnName = "prodRestStahl"
                            Case "teilenr" : globalColumnName = "prodTeilStahl"
                            ' Both part-number columns map to the same steel global, so if a list
                            ' has both, the later column's write is what remains in the PLC.
                            Case "ersterwertvonteilenr" : globalColumnName = "prodTeilStahl"
                            Case Else : globalColumnName = ""
                        End Select
                    Else
                        Select Case .Columns(colLoop).ColumnName.ToLower
                            Case "losname" : globalColumnName = "prodLos"
                            Case "stabnr" : globalColumnName = "prodStab"
                            Case "rohlaenge" : globalColumnName = "prodRohlaenge"
                            Case "profilname" : globalColumnName = "prodProfilName"
                            Case "farbe" : globalColumnName = "prodProfilFarbe"
                            Case "flagopti" : globalColumnName = "prodFlagOpti"
                            Case "teilenr" : globalColumnName = "prodTeil"
                            ' Both spellings of the lengths column are accepted.
                            Case "teilelängen" : globalColumnName = "prodTeilelaengen"
                            Case "teilelaengen" : globalColumnName = "prodTeilelaengen"
                            Case Else : globalColumnName = ""
                        End Select

                    End If


                    If globalColumnName.Length > 0 Then
                        For rowLoop = 0 To .Rows.Count - 1
                            ' Example for a PVC list with LosName values A and B: the block
                            ' contains <prodLos index='0'>A</prodLos> and <prodLos
                            ' index='1'>B</prodLos>.
                            xmlDataStr.Append("<" & globalColumnName & " index='" & rowLoop & "'>")
                            xmlDataStr.Append(.Rows(rowLoop).ItemArray(colLoop))
                            xmlDataStr.Append("</" & globalColumnName & ">" & vbCrLf)
                        Next

                        xmlDataStr.Append("</Global.></dataentry>" & vbCrLf)

                        ' A copy of each block is written to the xml folder under the program
                        ' directory, one file per global, replacing the previous one.
                        IO.File.WriteAllText(Application.StartupPath & "\xml\" & globalColumnName & ".xml", xmlDataStr.ToString, System.Text.Encoding.UTF8)

                        cAds.writeXmlToSymbol("~", xmlDataStr.ToString, "", True)
                    End If

                    xmlDataStr = New Text.StringBuilder()
                Next
            End With

            cAds.WriteToPLC(".writeProdInput" & plcItemName, True, False)

            xmlDataStr = Nothing
            GC.Collect()

            bRet = True

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Pads a table up to arrSize rows with copies of one blank row. Each column gets an empty
    ''' string, or 0 if it refuses strings, or False if it refuses numbers too. The loop stops only
    ''' when the count equals arrSize exactly, so the table must hold fewer than arrSize rows on
    ''' entry.
    ''' </summary>
    Private Sub writeEmptyRowToDataTable(ds As DataSet, tabName As String, arrSize As Integer)

        Try
            Dim dr As DataRow = ds.Tables(tabName).NewRow
            With dr
                For count_k = 0 To .ItemArray.Count - 1
                    Try
                        .Item(count_k) = ""
                    Catch
                        Try
                            .Item(count_k) = 0
                        Catch
                            .Item(count_k) = False
                        End Try
                    End Try
                Next
            End With

            ds.Tables(tabName).Rows.Add(dr)

            ' Example: with one data row and arrSize 4, adding the blank row makes two, and two
            ' imported copies make four.
            Do While ds.Tables(tabName).Rows.Count <> arrSize
                ds.Tables(tabName).ImportRow(dr)
            Loop

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Adds an auto-increment index column serialised as an XML attribute and fills it for each
    ''' row. The value comes from the first primary-key column when one exists and converts to
    ''' Int32; otherwise it comes from a counter starting at indexStart. Example without a key and
    ''' indexStart 0: rows get 0, 1, 2 and 3. On a table that already has the column, the failed Add
    ''' is ignored and the existing column is refilled.
    ''' </summary>
    Public Sub AddIndexAttributToDataTable(ds As DataSet, tabName As String, Optional indexStart As Integer = 0)

        Dim autoIndexColumm As New DataColumn("index")
        autoIndexColumm.AllowDBNull = True
        autoIndexColumm.AutoIncrement = True
        autoIndexColumm.ColumnMapping = MappingType.Attribute


        Try
            Try
                ds.Tables(tabName).Columns.Add(autoIndexColumm)
            Catch ex As Exception
            End Try

            Dim primaryKeyColName As String

            If ds.Tables(tabName).PrimaryKey.Count = 0 Then   '*** Falls kein PrimaryKey vorhanden, dann Zeielnr. nutzen ***
                primaryKeyColName = ""
            Else
                primaryKeyColName = ds.Tables(tabName).PrimaryKey(0).ToString '*** PrimaryKey-Namen merken ***
            End If

            Dim st_index As Integer = indexStart
            Dim index As Integer

            For Each iRow In ds.Tables(tabName).Rows            '*** Alle Datenzeilen durchlaufen ***

                If primaryKeyColName <> "" Then                 '*** Falls ein PrimaryKey definiert wurde, diesen nutzen ***
                    Try
                        index = Convert.ToInt32(iRow(primaryKeyColName))
                    Catch ex As Exception
                        ' The counter advances for every row, keyed or not, so a fallback takes
                        ' the row's position rather than the next unused number.
                        index = st_index
                    End Try

                Else                                            '*** Ansonsten Index in Datentabelle einsetzen ***
                    index = st_index

                End If
                iRow("index") = index

                st_index += 1

            Next
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Loads up to arrSize rows of queryStr into dsProddataPLC under the symbol name without its
    ''' first character, pads and indexes them, and writes the set to the symbol itself rather than
    ''' its .data member. On success it raises bReq and saves the set as XML in an xml folder
    ''' relative to the working directory.
    ''' </summary>
    Private Function WriteDBTableToPLC(plcVarName As String, conn As OleDbConnection, queryStr As String, Optional arrSize As Integer = 4) As Boolean

        Dim bRet As Boolean

        Try
            Dim selectString As String = ""
            Dim plcItemName As String = plcVarName.Substring(1)

            bRet = False

            If arrSize > 0 Then
                If queryStr.Length > 0 Then selectString = queryStr
            End If


            If selectString.Length > 0 Then
                dsProddataPLC.Clear()
                dsProddataPLC.DataSetName = "dataentry"
                Try
                    Call cAds.WriteToPLC(plcVarName & ".bReq", False, False)
                    adapt_dsProddataPLC = New OleDbDataAdapter(selectString, conn)
                    adapt_dsProddataPLC.Fill(dsProddataPLC, 0, arrSize, plcItemName)

                    writeEmptyRowToDataTable(dsProddataPLC, plcItemName, arrSize)
                    AddIndexAttributToDataTable(dsProddataPLC, plcItemName)

                    If cAds.writeDataSet(plcVarName, dsProddataPLC, "", plcItemName) = 0 Then
                        cAds.WriteToPLC(plcVarName & ".bReq", True, False)
                        bRet = True

                        dsProddataPLC.WriteXml("xml\" & plcItemName & ".XML")

                    End If
                Catch

                End Try
            End If

        Catch
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Sets a bar's BarInput (the time for an acknowledgement, empty to withdraw it) and moves the
    ''' bar in ID order to the position of the first unacknowledged row of the list query, shifting
    ''' that row and all later ones up by one. Example: IDs 5 and 6 acknowledged, 7 open, bar at 9:
    ''' bar_ID is 7, IDs 7 and above shift so the bar becomes 10, then the bar takes 7, right after
    ''' the acknowledged ones. Each step swallows its own errors, so 1 means the steps ran; 2 means
    ''' local rows also received the new BarInput.
    ''' </summary>
    Private Function set_BarQuit(cCommData As clsCommData,
                                 losName As String,
                                 stabNr As Long,
                                 Optional setVal As String = "" _
                                 ) As Integer

        Dim iRet As Integer = 0

        Try
            Dim cmd As OleDbCommand = New OleDbCommand

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            cmd.Connection = cCommData.connDatabase

            Try
                Dim bar_ID As Integer
                Dim cur_bar_ID As Integer

                Dim databaseName As String = cCommData.ds.DataSetName

                ' The PVC set uses unprefixed names; any other set name prefixes the list query,
                ' the ID column and the StabDaten table.
                If databaseName = "PVC" Then databaseName = ""

                cmd.CommandText = "SELECT * from [" & databaseName & cCommData.dsListe & "]"

                Try
                    Dim dataReader As OleDbDataReader = cmd.ExecuteReader()
                    Try
                        While dataReader.Read()
                            ' Until an open row is found, bar_ID stays one above the highest ID
                            ' read, so without open rows the bar goes to the end.
                            If CInt(dataReader(databaseName & "StabDaten.ID")) >= bar_ID Then bar_ID = CInt(dataReader(databaseName & "StabDaten.ID")) + 1
                            If dataReader("BarInput").ToString.Length = 0 Then
                                bar_ID = dataReader(databaseName & "StabDaten.ID")
                                Exit While
                            End If
                        End While
                    Catch

                    Finally
                        If Not IsNothing(dataReader) Then dataReader.Close()
                    End Try
                Catch

                End Try

                Try
                    cmd.CommandText = "SELECT ID, LosName, StabNr FROM " & databaseName & "StabDaten" &
                                      " WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"
                    setSqlParams(cmd, losName)

                    Dim dataReader As OleDbDataReader = cmd.ExecuteReader()
                    Try
                        If dataReader.HasRows Then
                            dataReader.Read()

                            cur_bar_ID = dataReader("ID")

                        End If
                    Catch

                    Finally
                        If Not IsNothing(dataReader) Then dataReader.Close()
                    End Try
                Catch

                End Try

                ' When the bar already sits at the target ID, no shift is needed. If the bar
                ' wasn't found, cur_bar_ID stays 0.
                If bar_ID <> cur_bar_ID Then
                    Try
                        cmd.CommandText = "UPDATE " & databaseName & "StabDaten SET ID=ID+1 WHERE (ID>=" & bar_ID & ");"
                        setSqlParams(cmd)
                        cmd.ExecuteNonQuery()
                    Catch

                    End Try

                End If

                Try
                    cmd.CommandText = "UPDATE " & databaseName & "StabDaten SET BarInput=?,ID=" & bar_ID & " WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"
                    ' Parameters follow the order of the ? marks: BarInput first, then LosName.
                    setSqlParams(cmd, setVal, losName)
                    cmd.ExecuteNonQuery()
                Catch

                End Try

                iRet = 1

            Catch ex As Exception
                ShowHint(ex.Message, "set_BarQuit (1)", "Message from internal function:", True)

            Finally
                cCommData.connDatabase.Close()
            End Try

            If iRet = 1 Then
                Dim rowsSelect As DataRow() = cCommData.ds.Tables(cCommData.dsListe).Select("LosName='" & losName.Replace("'", "''") & "'AND StabNr=" & stabNr)
                Dim count_i As Integer
                For count_i = 0 To rowsSelect.GetUpperBound(0)
                    ' Only BarInput is updated locally; the new IDs are not copied into the list.
                    rowsSelect(count_i)("BarInput") = setVal
                Next
                If count_i > 0 Then iRet = 2
            End If

        Catch ex As Exception
            ShowHint(ex.Message, "set_BarQuit (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Counts the acknowledged rows of the named query against all of its rows and writes the ratio
    ''' (for example, 2 of 7 gives 2/7) to plcVarname, and the first unacknowledged row's ProfilName
    ''' to the same name with Data replaced by NextProfil. Callers pass the list name, so the
    ''' figures come from the database rather than the local DataSet. The writes sit in the outer
    ''' Finally and so happen even after a database error, then with an empty or partial ratio.
    ''' Returns 0 in every case.
    ''' </summary>
    Private Function set_QuitBarInfo(cCommData As clsCommData, queryName As String, plcVarname As String) As Object

        Dim res As Object = 0
        Dim prodTotal As String = ""
        Dim lastProfil As String = ""

        Try

            Try
                Dim cmd As OleDbCommand = New OleDbCommand
                Dim dataReader As OleDbDataReader
                Dim prodQuit As Integer = 0
                Dim prodRows As Integer = 0

                Try
                    If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
                Catch
                    Thread.Sleep(10)
                    If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
                End Try
                cmd.Connection = cCommData.connDatabase

                cmd.CommandText = "SELECT * from [" & queryName & "]"
                Try
                    dataReader = cmd.ExecuteReader()
                    Try
                        While dataReader.Read()
                            If dataReader("BarInput").ToString.Length > 0 Then
                                prodQuit += 1
                            ElseIf lastProfil = "" Then
                                lastProfil = dataReader("ProfilName").ToString
                            End If
                            prodRows += 1
                        End While
                    Catch ex As Exception
                        ShowHint(ex.Message, "get_BarQuit (2)", "Message from internal function:", True)
                    Finally
                        If Not IsNothing(dataReader) Then dataReader.Close()
                        prodTotal &= prodQuit & "/" & prodRows
                    End Try
                Catch ex As Exception
                    ShowHint(ex.Message, "get_BarQuit (1)", "Message from internal function:", True)
                Finally
                    cCommData.connDatabase.Close()
                End Try
            Catch ex As Exception
                ShowHint(ex.Message, "get_BarQuit (0)", "Message from internal function:", True)
            End Try

        Finally
            WriteVarToPLC(plcVarname, prodTotal)
            WriteVarToPLC(plcVarname.Replace("Data", "NextProfil"), lastProfil)
        End Try

        Return res

    End Function

    ''' <summary>
    ''' Marks a bar finished. For PVC, BarInput is emptied first; then StabDaten.Fertig gets the
    ''' current time, and for any other set the matching TeileDaten rows get it too. The bar's local
    ''' rows are then removed. Each UPDATE ignores its own failure, so 1 is returned once the steps
    ''' have run, and 2 when local rows were removed.
    ''' </summary>
    Private Function set_BarReady(cCommData As clsCommData, losName As String, stabNr As Long) As Integer

        Dim iRet As Integer = 0

        Try

            Dim databaseName As String
            Dim cmd As OleDbCommand = New OleDbCommand

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try
                cmd.Connection = cCommData.connDatabase

                databaseName = cCommData.ds.DataSetName

                ' A non-PVC set name becomes the table prefix, so a set named X updates XStabDaten
                ' and XTeileDaten.
                If databaseName = "PVC" Then databaseName = ""

                If cCommData.ds.DataSetName = "PVC" Then
                    '*** Bei PVC bei StabDaten-Fertig den Barinput löschen ***
                    Try
                        cmd.CommandText = "UPDATE " & databaseName & "StabDaten SET BarInput='' WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"
                        setSqlParams(cmd, losName)
                        cmd.ExecuteNonQuery()
                    Catch

                    End Try
                End If

                '*** StabDaten mit Fertigvermerk konfigurieren ***
                Try
                    cmd.CommandText = "UPDATE " & databaseName & "StabDaten SET Fertig='" & Date.Now & "' WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"
                    setSqlParams(cmd, losName)
                    cmd.ExecuteNonQuery()
                Catch

                End Try


                iRet = 1

                Try
                    ' PVC parts are left unmarked; only prefixed part tables get the Fertig stamp.
                    If databaseName.Length > 0 Then
                        cmd.CommandText = "Update " & databaseName & "TeileDaten Set Fertig='" & Date.Now & "' WHERE ((LosName=?) AND (StabNr=" & stabNr & "));"
                        setSqlParams(cmd, losName)
                        cmd.ExecuteNonQuery()
                    End If
                Catch

                Finally
                    ' The connection is closed here, before the local DataSet work below.
                    cCommData.connDatabase.Close()
                End Try

                If iRet = 1 Then
                    Dim findRows() As DataRow
                    findRows = cCommData.ds.Tables(cCommData.dsListe).Select("LosName='" & losName.Replace("'", "''") & "'AND StabNr=" & stabNr)

                    Dim count_i As Integer

                    For count_i = 0 To findRows.GetUpperBound(0)
                        cCommData.ds.Tables(cCommData.dsListe).Rows.Remove(findRows(count_i))
                    Next
                    If count_i > 0 Then iRet = 2

                End If

            Catch ex As Exception
                ShowHint(ex.Message, "set_BarReady (1)", "Message from internal function:", True)
            End Try

        Catch ex As Exception
            ShowHint(ex.Message, "set_BarReady (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Deletes every unacknowledged PVC bar that has at least one part shorter than 9, judged per
    ''' part rather than by the sum that Move_PVCBarToEnd uses. Matches are collected first and the
    ''' reader is closed; then the same command deletes them one by one. Only the database changes,
    ''' and local rows stay in place.
    ''' </summary>
    Private Sub delete_EmptyBars(cCommData As clsCommData)

        Try

            Dim cmd As OleDbCommand = New OleDbCommand
            Dim dataReader As OleDbDataReader = Nothing
            Dim markedBars As New Collection

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try
                cmd.Connection = cCommData.connDatabase

                If cCommData.ds.DataSetName = "PVC" Then
                    '*** PVC Stäbe unter 9m immer löschen ***
                    Try
                        cmd.CommandText = "SELECT StabDaten.LosName, StabDaten.StabNr FROM StabDaten" &
                                          " INNER JOIN TeileDaten On (StabDaten.StabNr = TeileDaten.StabNr) And (StabDaten.LosName = TeileDaten.LosName)" &
                                          " WHERE (((StabDaten.BarInput) Is Null Or (StabDaten.BarInput)='') AND ((TeileDaten.TeileLaenge)<9))" &
                                          " GROUP BY StabDaten.LosName, StabDaten.StabNr;"

                        dataReader = cmd.ExecuteReader()
                        If dataReader.HasRows Then
                            Try
                                While dataReader.Read()
                                    ' Each entry holds the lot name and the bar number as strings;
                                    ' the lot is bound as a parameter and the bar number goes into
                                    ' the DELETE text.
                                    markedBars.Add(New Object() {dataReader("LosName").ToString, dataReader("StabNr").ToString})
                                End While
                                dataReader.Close()
                                If markedBars.Count > 0 Then
                                    For Each markedBar As Object() In markedBars
                                        cmd.CommandText = "DELETE FROM StabDaten WHERE ((LosName=?) AND (StabNr=" & markedBar(1) & "));"
                                        setSqlParams(cmd, markedBar(0))
                                        cmd.ExecuteNonQuery()
                                    Next
                                End If


                            Catch ex As Exception

                            End Try
                        End If

                    Catch

                    End Try

                End If

            Catch ex As Exception
                ShowHint(ex.Message, "delete_EmptyBars (1)", "Message from internal function:", True)
            Finally
                If Not IsNothing(dataReader) Then dataReader.Close()

                cCommData.connDatabase.Close()
            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stamps one part finished: TeileDaten.Fertig becomes markText followed by the current time.
    ''' Local rows with the same lot and TeileNr are removed, giving 2 when any were found. A failed
    ''' UPDATE returns 0 and leaves the list unchanged.
    ''' </summary>
    Private Function mark_Piece(cCommData As clsCommData, losName As String, teileNr As Integer, markText As String) As Integer

        Dim iRet As Integer = 0

        Try

            Dim databaseName As String
            Dim cmd As OleDbCommand = New OleDbCommand

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try
                cmd.Connection = cCommData.connDatabase

                databaseName = cCommData.ds.DataSetName

                If databaseName = "PVC" Then databaseName = ""

                '*** Teil als fertig vermerken ***
                cmd.CommandText = "UPDATE " & databaseName & "TeileDaten SET Fertig=? WHERE ((LosName=?) AND (TeileNr=" & teileNr & "));"
                ' Parameters follow the order of the ? marks: the mark text first, then LosName.
                setSqlParams(cmd, markText & Date.Now, losName)
                cmd.ExecuteNonQuery()
                iRet = 1

            Catch ex As Exception
                ShowHint(ex.Message, "mark_Piece (1)", "Message from internal function:", True)

            Finally
                cCommData.connDatabase.Close()
            End Try

            If iRet = 1 Then
                Dim findRows() As DataRow
                findRows = cCommData.ds.Tables(cCommData.dsListe).Select("LosName='" & losName.Replace("'", "''") & "'AND TeileNr=" & teileNr)

                Dim count_i As Integer

                For count_i = 0 To findRows.GetUpperBound(0)
                    cCommData.ds.Tables(cCommData.dsListe).Rows.Remove(findRows(count_i))
                Next
                If count_i > 0 Then iRet = 2

            End If

        Catch ex As Exception
            ShowHint(ex.Message, "mark_Piece (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Walks the StahlSynchronisierung query. For each row, the steel part whose PVCTeileNr matches
    ''' gets Fertig stamped, and local list rows with that lot and the row's TeileNr are removed.
    ''' The updates run on a separate command while the reader stays open on cmdSelect. An error on
    ''' any row stops the walk and returns 0, while rows handled before it remain changed.
    ''' </summary>
    Private Function synchronize_SteelToPvc(cCommData As clsCommData) As Integer

        Dim iRet As Integer = 0

        Try
            Dim cmdSelect As OleDbCommand = New OleDbCommand
            Dim cmd As OleDbCommand = New OleDbCommand

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try
                Dim stahlData As OleDbDataReader

                cmdSelect.Connection = cCommData.connDatabase
                cmd.Connection = cCommData.connDatabase

                cmdSelect.CommandText = "SELECT * from [StahlSynchronisierung]"

                stahlData = cmdSelect.ExecuteReader()

                Try
                    While stahlData.Read()

                        Dim loc_losName As String = stahlData("LosName").ToString
                        ' A TeileNr that doesn't convert to Long throws and ends the walk.
                        Dim loc_teileNr As Long = CLng(stahlData("TeileNr").ToString)

                        '*** Stahl als fertig markieren ***
                        cmd.CommandText = "Update StahlTeiledaten Set StahlTeiledaten.Fertig='" & Now() & "' WHERE (([StahlTeiledaten]![LosName]=?) AND " &
                                            "([StahlTeiledaten]![PVCTeileNr]=" & stahlData("PVCTeileNr").ToString & "));"
                        setSqlParams(cmd, loc_losName)

                        cmd.ExecuteNonQuery()

                        '*** PVC/Stahldaten synchronisieren / Stahl-Fertig Info in PVC löschen ***
                        Dim findRows() As DataRow
                        findRows = cCommData.ds.Tables(cCommData.dsListe).Select("LosName='" & loc_losName.Replace("'", "''") & "'AND TeileNr=" & loc_teileNr)

                        Dim count_i As Integer

                        For count_i = 0 To findRows.GetUpperBound(0)
                            cCommData.ds.Tables(cCommData.dsListe).Rows.Remove(findRows(count_i))
                        Next
                    End While
                    iRet = 1

                Catch ex As Exception
                    ShowHint(ex.Message, "synchronize_SteelToPvc (2)", "Message from internal function:", True)
                Finally
                    If Not IsNothing(stahlData) Then stahlData.Close()
                End Try

            Catch ex As Exception
                ShowHint(ex.Message, "synchronize_SteelToPvc (1)", "Message from internal function:", True)
            Finally
                cCommData.connDatabase.Close()
            End Try

        Catch ex As Exception
            ShowHint(ex.Message, "synchronize_SteelToPvc (0)", "Message from internal function:", True)
        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Reopens steel work in two steps. First, each finished steel bar that still has an unfinished
    ''' part loses its Fertig. Then each part whose Fertig starts with Cutted and that has a
    ''' Freigabe loses its Fertig. Parts reset in the second step were still marked during the
    ''' first, so their bars reopen only on a later call. The second step runs even if the first
    ''' fails, and 1 is returned only when the second succeeds.
    ''' </summary>
    Private Function recall_SteelBars(cCommData As clsCommData) As Integer

        Dim iRet As Integer = 0

        Try
            Dim cmd As OleDbCommand = New OleDbCommand

            Try
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            Catch
                Thread.Sleep(10)
                If Not cCommData.connDatabase.State = ConnectionState.Open Then cCommData.connDatabase.Open()
            End Try

            Try

                cmd.Connection = cCommData.connDatabase

                cmd.CommandText = "Update StahlStabdaten INNER JOIN StahlTeiledaten ON (StahlStabdaten.StabNr =" &
                                  " StahlTeiledaten.StabNr) AND (StahlStabdaten.LosName = StahlTeiledaten.LosName)" &
                                  " Set StahlStabdaten.Fertig=Null Where (((StahlTeiledaten.Fertig) Is Null)" &
                                  " AND ((StahlStabdaten.Fertig) Is Not Null)); "

                cmd.ExecuteNonQuery()

            Catch ex As Exception
                ShowHint(ex.Message, "recall_SteelBars (1)", "Message from internal function:", True)
            End Try

            Try
                cmd.CommandText = "Update StahlTeiledaten Set StahlTeiledaten.Fertig=Null Where (((Left([StahlTeiledaten.Fertig],6))='Cutted')" &
                                  " AND ((StahlTeiledaten.Freigabe) Is Not Null)); "

                cmd.ExecuteNonQuery()
                iRet = 1

            Catch ex As Exception
                ShowHint(ex.Message, "recall_SteelBars (2)", "Message from internal function:", True)
            Finally
                cCommData.connDatabase.Close()
            End Try

        Catch ex As Exception
            ShowHint(ex.Message, "recall_SteelBars (0)", "Message from internal function:", True)
        End Try

        Return iRet


    End Function

    ''' <summary>
    ''' Turns a function code into a write on the P_Unilink struct. The received-bar and bar-done
    ''' codes send an XML block with the lot name and bar number through the bReq handshake of
    ''' WriteStructDataToPLC and return 1 on success. The loading-change code returns 1 in any case
    ''' and writes state into ChgLoadingState only when that flag reads False, so a pending True is
    ''' not overwritten. Other codes return 0.
    ''' </summary>
    Private Function writeToUnilink(func As Integer, Optional state As Boolean = False, Optional mode As Integer = 0, Optional losname As String = "", Optional stabNr As Long = 0, Optional teileNr As Integer = 0) As Integer

        Dim iRet As Integer = 0

        Try
            Dim funcCodeString As String = ""

            Select Case func
                Case COM_FUNCTIONNUMBER.UL_COMFUNC_QUITBARINPUT
                    funcCodeString &= "<dataentry>" & vbCrLf
                    ' CDATA keeps characters such as < or & in the lot name from breaking the XML.
                    funcCodeString &= "<Job><![CDATA[" & losname & "]]></Job>" & vbCrLf
                    funcCodeString &= "<Number>" & stabNr & "</Number>" & vbCrLf
                    funcCodeString &= "</dataentry>" & vbCrLf
                    If WriteStructDataToPLC("P_Unilink.ReceivedBar", funcCodeString) Then iRet = 1

                Case COM_FUNCTIONNUMBER.UL_COMFUNC_BARDONE
                    funcCodeString &= "<dataentry>" & vbCrLf
                    funcCodeString &= "<Job><![CDATA[" & losname & "]]></Job>" & vbCrLf
                    funcCodeString &= "<Number>" & stabNr & "</Number>" & vbCrLf
                    funcCodeString &= "</dataentry>" & vbCrLf
                    If WriteStructDataToPLC("P_Unilink.Delete", funcCodeString) Then iRet = 1

                Case COM_FUNCTIONNUMBER.UL_COMFUNC_LOADINGCHANGED
                    iRet = 1
                    Dim bState As Boolean
                    If cAds.ReadFromPLC("P_Unilink.ChgLoadingState", bState, True) = 0 Then
                        If Not bState Then cAds.WriteToPLC("P_Unilink.ChgLoadingState", state, False)
                    End If

            End Select

        Catch ex As Exception

        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Rebinds a reused command's parameters: the old ones are cleared, then one positional ?
    ''' parameter is added per value in order, with Nothing becoming an empty string. Called with no
    ''' values it only clears, which is needed before running SQL without placeholders on a command
    ''' that still carries earlier parameters.
    ''' </summary>
    Private Sub setSqlParams(cmd As OleDbCommand, ParamArray values() As Object)

        cmd.Parameters.Clear()
        For Each value As Object In values
            cmd.Parameters.AddWithValue("?", If(value, ""))
        Next

    End Sub

End Class
