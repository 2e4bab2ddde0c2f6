''' <summary>
''' Defines a log entry whose ToString prints the time to milliseconds, then the machine, then the
''' text, without the log type. It also defines the enum of log categories that Add takes.
''' </summary>
Public Class CLS_Log

    Public Sub Add(ByVal text As String, ByVal Machine As E_MachineID, ByVal Typ As E_LogType)

    End Sub

    Structure S_LogItem
        Dim Text As String
        Dim Time As Date
        Dim Machine As E_MachineID
        Dim LogType As E_LogType

        Overrides Function ToString() As String
            Return String.Format("{0:dd.MM.yyyy HH.mm.ss.fff}: {2} : {1}", Time, Text, Machine.ToString)
        End Function
    End Structure

    Enum E_LogType
        UndefiniedMessage   'Text / Error
        Information         'General Information
        Warning
        [Error]
        Printer             'Log Printersettings
        Data                'log data
    End Enum

End Class
