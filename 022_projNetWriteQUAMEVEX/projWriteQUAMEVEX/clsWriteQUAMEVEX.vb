Imports System.Runtime.InteropServices
Imports projADS

''' <summary>
''' The QUAMEVEX writer that projNetWriteQUAMEVEX creates by ProgId, one for each *.bcnf module
''' file. When the PLC sets the module's trigger (connectVar), the host calls doRead: it reads the
''' requested job and bar number from the PLC and writes that bar's data file
''' (appPath\ProdDat\Jobs\job\Bars\bar.xml, made by XMLToPlc) into the PLC data structure.
''' </summary>
<ProgId("projWriteQUAMEVEX.clsWriteQUAMEVEX")>
Public Class clsWriteQUAMEVEX
    Public eventSource As String = "WriteQUAMEVEX"
    Public connectVar As String = ""
    Public netId As String = ""
    Public runtime As Short = 801
    Private jobVar As String = ""
    Private barVar As String = ""
    Private dataVar As String = ""
    Private appPath As String = ""
    Private cnfPath As String = ""
    Private cAds As AdsConnection
    Private errors As New Queue(Of String)

    ''' <summary>
    ''' Each read returns the next pending message, "" when none is left.
    ''' </summary>
    Public ReadOnly Property [Error]() As String
        Get
            If errors.Count = 0 Then Return ""
            Return errors.Dequeue()
        End Get
    End Property

    Public Sub initIt(ByVal applicationPath As String, ByVal cnfFile As String)
        appPath = applicationPath
        cnfPath = cnfFile
        readConfig()
    End Sub

    ''' <summary>
    ''' The module file holds clsMySettings rows (Setting / Value) in any table.
    ''' </summary>
    Private Sub readConfig()
        Try
            Dim ds As New DataSet
            ds.ReadXml(cnfPath)
            For Each tbl As DataTable In ds.Tables
                If tbl.Columns.Contains("Setting") And tbl.Columns.Contains("Value") Then
                    For Each row As DataRow In tbl.Rows
                        Dim val As String = row("Value").ToString
                        Select Case row("Setting").ToString.ToUpper
                            Case "NETID" : netId = val
                            Case "RUNTIME" : runtime = CShort(val)
                            Case "CONNECTVAR" : connectVar = val
                            Case "JOBVAR" : jobVar = val
                            Case "BARVAR" : barVar = val
                            Case "DATAVAR" : dataVar = val
                        End Select
                    Next
                End If
            Next
        Catch ex As Exception
            errors.Enqueue("Error read config " & cnfPath & ": " & ex.Message)
        End Try
    End Sub

    Public Sub connectEx()
        If cAds Is Nothing Then
            cAds = New AdsConnection(appPath, -1, netId, runtime, eventSource)
        End If
    End Sub

    Public Sub doRead()
        Dim job As String = ""
        Dim bar As Integer = 0
        cAds.ReadFromPLC(jobVar, job, False)
        cAds.ReadFromPLC(barVar, bar, False)
        Dim barFile As String = appPath & "\ProdDat\Jobs\" & job & "\Bars\" & bar & ".xml"
        If Not File.Exists(barFile) Then
            errors.Enqueue("QUAMEVEX: no data for job " & job & " bar " & bar & " (" & barFile & ")")
            Exit Sub
        End If
        Using xmlSrv As New TCXMLDATASRVLib.TcXmlDataSrv
            xmlSrv.WriteXmlToSymbol(netId, runtime, dataVar, File.ReadAllText(barFile), "/dataentry/Bar")
        End Using
    End Sub

    ''' <summary>
    ''' Reads the module file again; the next trigger connects anew.
    ''' </summary>
    Public Sub reConnect()
        closeIt()
        readConfig()
    End Sub

    Public Sub closeIt()
        If cAds IsNot Nothing Then
            cAds.close()
            cAds = Nothing
        End If
    End Sub
End Class
