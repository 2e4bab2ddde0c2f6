' Stand-in for the network label printer (Intermec/Zebra, raw printing on TCP port 9100) that 001's print
' server sends labels to: it listens on this machine (127.0.0.1), takes what one connection sends as one
' print job and keeps the jobs, in memory and, when a folder is given, as files Job<n>.prn in it.
' By hand: "mono LabelPrinter.exe [port] [folder]" prints each job it receives.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class Etikettendrucker
    Implements IDisposable

    Private ReadOnly _Listener As TcpListener
    Private ReadOnly _Ordner As String
    Private ReadOnly _Auftraege As New List(Of String)

    Public Sub New(Optional ByVal Port As Integer = 9100, Optional ByVal Ordner As String = Nothing)
        _Ordner = Ordner
        _Listener = New TcpListener(IPAddress.Loopback, Port)
        _Listener.Start()
        Dim T As New Threading.Thread(AddressOf Annehmen) With {.IsBackground = True}
        T.Start()
    End Sub

    ''' <summary>The print jobs received so far, oldest first.</summary>
    Public ReadOnly Property Auftraege As String()
        Get
            SyncLock _Auftraege
                Return _Auftraege.ToArray()
            End SyncLock
        End Get
    End Property

    Private Sub Annehmen()
        Try
            Do
                Using Client As TcpClient = _Listener.AcceptTcpClient(), Daten As New MemoryStream
                    Client.GetStream().CopyTo(Daten)
                    Dim Auftrag As String = Text.Encoding.Default.GetString(Daten.ToArray())
                    SyncLock _Auftraege
                        _Auftraege.Add(Auftrag)
                        If _Ordner IsNot Nothing Then File.WriteAllText(Path.Combine(_Ordner, "Job" & _Auftraege.Count & ".prn"), Auftrag, Text.Encoding.Default)
                    End SyncLock
                End Using
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Listener.Stop()
    End Sub

    Public Shared Sub Main(ByVal Args As String())
        Dim Ordner As String = If(Args.Length > 1, Args(1), Nothing)
        If Ordner IsNot Nothing Then Directory.CreateDirectory(Ordner)
        Using Drucker As New Etikettendrucker(If(Args.Length > 0, CInt(Args(0)), 9100), Ordner)
            Console.WriteLine("Label printer stand-in listening on 127.0.0.1:" & If(Args.Length > 0, Args(0), "9100"))
            Dim Gesehen As Integer = 0
            Do
                Threading.Thread.Sleep(500)
                Dim Jobs As String() = Drucker.Auftraege
                For Gesehen = Gesehen To Jobs.Length - 1
                    Console.WriteLine("Job " & (Gesehen + 1) & ":" & Environment.NewLine & Jobs(Gesehen))
                Next
            Loop
        End Using
    End Sub
End Class
