' Moves the label text of a part from table Druckdaten to a printer or to a file. DoWork looks the
' text up by lot name and part number and hands it to EttikettNachdrucken. EttikettNachdrucken may
' put a frame label in front of it, then either queues the text in _Puffer or writes it as a .prn
' file. In queue mode, BackgroundPrinting runs on BackgroundPrintingThread, sends the head of the
' queue and removes it only after the write went through. The LTS flags and Connected let callers
' watch both sides, and CloseBackgroundprinting ends the loop.
Imports System.Data.OleDb

''' <summary>
''' Label print server behind CLS_PrintserverSchnittstelle: takes the label data of a part from
''' table Druckdaten of the program database and hands each label to the printer. In network
''' self-print mode (Settings.DruckerTypIntermecSelbstDruckenNetzwerk) the labels wait in a buffer
''' that BackgroundPrintingThread sends to the printer at Settings.DruckerNetIP (port 9100, the
''' printers' raw port); otherwise each label is written as a file to Settings.PC_Printserver_Pfad.
''' </summary>
Public Class CLS_Printserver
    Public Event StateChanged(ByVal NewState As E_State)
    Public Event PrinterResponse(ByVal e As String)

    ''' <summary>
    ''' Read once when the instance is built; a later change of Settings.Path_Prog reaches DoWork
    ''' only if this field is set again.
    ''' </summary>
    Public progMdbPath As String = Settings.Path_Prog
    ''' <summary>
    ''' One-shot flag: EttikettNachdrucken applies it to the next label and clears it.
    ''' </summary>
    Public NaechstesEttiketMitRahmen As Boolean
    ''' <summary>
    ''' Creating the Thread doesn't run it; queued labels are sent only after Start is called, and
    ''' as a background thread it doesn't keep the process alive.
    ''' </summary>
    Public BackgroundPrintingThread As New Threading.Thread(AddressOf BackgroundPrinting) With {.IsBackground = True}
    Public Property LTS As Boolean
    Public Property LTS_Working1 As Boolean
    Public Property LTS_Working2 As Boolean
    Public Property Connected As Boolean

    Private _Ads As CLS_Ads
    ''' <summary>
    ''' Shared by the caller's thread and the background loop, so every access takes SyncLock
    ''' _Puffer.
    ''' </summary>
    Private ReadOnly _Puffer As New Queue(Of String)
    Private _CloseBackground As Boolean

    Public ReadOnly Property PrintJobsInBuffer As Integer
        Get
            SyncLock _Puffer
                Return _Puffer.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>Verbindet mit der SPS (Settings.ADS_NetID/ADS_Port)</summary>
    Public Sub adsconnect()
        _Ads = New CLS_Ads(Settings.ADS_NetID, Settings.ADS_Port)
        _Ads.ADS_Connect()
        RaiseEvent StateChanged(E_State.Running)
    End Sub

    ''' <summary>Druckt das Etikett eines Teils aus der Tabelle Druckdaten; False, wenn es keines gibt.</summary>
    Public Function DoWork(ByVal Losname As String, ByVal Teilenummer As Int16) As Boolean
        Dim Daten As String = Nothing
        Using conn As New OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", progMdbPath))
            conn.Open()
            Dim cmd As New OleDbCommand("SELECT Etikettendaten FROM Druckdaten WHERE LosName=? AND TeileNr=?", conn)
            ' OleDb binds ? placeholders by position, so these two must stay in the query's order.
            cmd.Parameters.AddWithValue("?", Losname)
            cmd.Parameters.AddWithValue("?", Teilenummer)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            ' No row or a NULL field leaves Daten as Nothing, and DoWork returns False without
            ' printing.
            If dr.Read AndAlso Not dr.IsDBNull(0) Then Daten = dr.GetString(0)
            dr.Close()
        End Using
        If Daten Is Nothing Then Return False
        EttikettNachdrucken(Losname, Teilenummer, Daten)
        Return True
    End Function

    ''' <summary>Druckt die übergebenen Etikettendaten</summary>
    Public Sub EttikettNachdrucken(ByVal Losname As String, ByVal Teilenummer As Int16, ByVal Druckdaten As String)
        LTS_Working1 = True
        ' With the default size 400×200 the prefix is a separate ZPL label drawing a 400×200 box
        ' with a 2-dot line, sent before the part's own label.
        If NaechstesEttiketMitRahmen Then Druckdaten = "^XA^FO0,0^GB" & Settings.DruckerNetSizeX & "," & Settings.DruckerNetSizeY & ",2^FS^XZ" & vbCrLf & Druckdaten
        NaechstesEttiketMitRahmen = False
        If Settings.DruckerTypIntermecSelbstDruckenNetzwerk Then
            SyncLock _Puffer
                _Puffer.Enqueue(Druckdaten)
            End SyncLock
        Else
            IO.Directory.CreateDirectory(Settings.PC_Printserver_Pfad)
            ' Lot "L7", part 3 gives L7_3.prn; a reprint overwrites the earlier file of the same
            ' part.
            IO.File.WriteAllText(IO.Path.Combine(Settings.PC_Printserver_Pfad, String.Format("{0}_{1}.prn", Losname, Teilenummer)), Druckdaten)
        End If
        LTS_Working1 = False
    End Sub

    Private Sub BackgroundPrinting()
        Do Until _CloseBackground
            Dim Daten As String = Nothing
            SyncLock _Puffer
                ' Peek, not Dequeue: the label stays queued until the write succeeds, so a failed
                ' connect or send is retried on the next pass.
                If _Puffer.Count > 0 Then Daten = _Puffer.Peek
            End SyncLock
            If Daten IsNot Nothing Then
                LTS_Working2 = True
                Try
                    Using Client As New Net.Sockets.TcpClient(Settings.DruckerNetIP, 9100)
                        Connected = True
                        Dim Stream As Net.Sockets.NetworkStream = Client.GetStream
                        Dim Bytes As Byte() = System.Text.Encoding.Default.GetBytes(Daten)
                        Stream.Write(Bytes, 0, Bytes.Length)
                        SyncLock _Puffer
                            _Puffer.Dequeue()
                        End SyncLock
                        ' Waits for a reply, then reads only the bytes already arrived and reports
                        ' them through PrinterResponse; like the error case, this event is raised
                        ' on this background thread.
                        Threading.Thread.Sleep(200)
                        If Client.Available > 0 Then
                            Dim Antwort(Client.Available - 1) As Byte
                            Stream.Read(Antwort, 0, Antwort.Length)
                            RaiseEvent PrinterResponse(System.Text.Encoding.Default.GetString(Antwort))
                        End If
                    End Using
                Catch ex As Exception
                    Connected = False
                    RaiseEvent PrinterResponse(ex.Message)
                End Try
                LTS_Working2 = False
            End If
            LTS = PrintJobsInBuffer > 0
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Public Sub CloseBackgroundprinting()
        _CloseBackground = True
        ' The loop sees the flag at its next pass; Join waits at most 2 s, so a send in progress
        ' may still be running when this returns.
        If BackgroundPrintingThread.IsAlive Then BackgroundPrintingThread.Join(2000)
    End Sub
End Class
