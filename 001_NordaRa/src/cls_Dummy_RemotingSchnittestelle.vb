' Defines the serializable job kinds and an event-argument type that carries a file, a machine ID
' and a job kind, plus an error text.
Imports System
Imports System.Runtime.Remoting

Public Class CLS_Dummy_RemotingSchnittestelle


    <System.Serializable()> Public Enum E_Job
        Undefinied = 0
        Datensatz
        Stab
        Teil
        DeleteLos
        DatensatzUndFreigabe
    End Enum

    <System.Serializable()> Public Class DoWorkEventArgs
        Inherits EventArgs

        Public ReadOnly Data As CLS_Datei
        Public ReadOnly Machine As Mod_Main.E_MachineID
        Public ReadOnly Job As CLS_Dummy_RemotingSchnittestelle.E_Job
        ''' <summary>
        ''' Err is the only writable field and starts as Nothing, while Data, Machine and Job are
        ''' fixed at construction.
        ''' </summary>
        Public Err As String = Nothing

        Public Sub New(ByVal Data As CLS_Datei, ByVal Machine As Mod_Main.E_MachineID, ByVal Job As CLS_Dummy_RemotingSchnittestelle.E_Job)
            Me.Data = Data
            Me.Machine = Machine
            Me.Job = Job
        End Sub

    End Class



End Class
