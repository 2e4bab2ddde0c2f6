' Carries one message for display or logging: its text, source, log target, entry type, priority,
' linked PLC variable names, optional function buttons and grouped messages. The constructor
' copies its arguments into the public fields and derives a key. It then calls cLog.resetHide(2)
' and ignores any failure from that call.
Option Explicit Off
Friend Class clsMsgBoxData
    Public msg As String
    Public msgType As clsConnBuilder.enumLogEntry
    Public lType As System.Diagnostics.EventLogEntryType
    Public prior As Integer
    Public source As String
    Public plcVar As String
    Public plcVarBool As String

    Public cFktKey As clsMsgBoxFunc
    Public multiMsg As Collection = Nothing
    Public Reset As Short
    Public detail As String
    Public key As String

    ''' <summary>
    ''' Fktkey is declared ByRef but is only read here.
    ''' </summary>
    Public Sub New(ByVal msgSource As String, ByVal userMsgText As String, Optional ByVal exceptDetail As String = "", Optional ByVal logType As clsConnBuilder.enumLogEntry = clsConnBuilder.enumLogEntry.ApplicationLog, Optional ByVal entryType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal priority As Integer = 1, Optional ByVal plcVarName As String = "", Optional ByRef Fktkey As clsMsgBoxFunc = Nothing, Optional ByVal multiMsgBox As Collection = Nothing, Optional ByVal Reset As Short = 0, Optional ByVal colkey As String = "", Optional ByVal plcVarNameBool As String = "")
        msg = userMsgText
        source = msgSource
        msgType = logType
        lType = entryType
        prior = priority
        plcVar = plcVarName
        plcVarBool = plcVarNameBool
        cFktKey = Fktkey
        multiMsg = multiMsgBox

        detail = exceptDetail

        ' Without colkey, the key joins source, text and PLC variable with #. For example, source
        ' Pump, text Overheat and no variable give Pump#Overheat#.
        If colkey = "" Then

            key = msgSource + "#" + userMsgText + "#" + plcVarName
        Else
            key = colkey
        End If

        Me.Reset = Reset
        Try

            cLog.resetHide(2)
        Catch ex As Exception

        End Try
    End Sub
End Class
