''' <summary>
''' Starts a background thread that connects the print server and then idles, waking every 500 ms
''' until Close raises the stop flag. While that loop runs, the print server's StateChanged events
''' update the state reported by State. Start must run before Close, because Close joins the thread
''' that Start creates. Printing and reprint requests are passed straight to the print server from
''' the caller's thread.
''' </summary>
Public Class CLS_PrintserverSchnittstelle
  Private WithEvents _ExecThread As System.Threading.Thread
  Private _CloseThread As Boolean = False
  Private _state As E_State = E_State.Stop
  <ThreadStatic()> Public WithEvents PrintServer As New CLS_Printserver

  Public ReadOnly Property State As E_State
    Get
      Return _state
    End Get
  End Property
  Public Sub Start(ByVal progMdbPath As String)
    PrintServer.progMdbPath = progMdbPath
    _ExecThread = New System.Threading.Thread(AddressOf ThreadSub) With {.IsBackground = True}
    _ExecThread.Start()
    If Settings.DruckerTypIntermecSelbstDruckenNetzwerk Then PrintServer.BackgroundPrintingThread.Start()
  End Sub

  Private Sub ThreadSub()
    Try
      ' If the connection throws, the loop and handler are skipped and State keeps its previous
      ' value.
      PrintServer.adsconnect()
      _state = E_State.Running
      AddHandler PrintServer.StateChanged, AddressOf OnStateChange

      Do
        ' Processes pending window messages on this worker thread between sleeps.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(500) '500 ms warten

      Loop Until _CloseThread = True

      RemoveHandler PrintServer.StateChanged, AddressOf OnStateChange

    Catch ex As Exception
      ' An aborted thread ends quietly instead of showing an error box.
      If TypeOf ex Is System.Threading.ThreadAbortException Then Return
      MessageBox.Show(Texte("Fehler Printserver: {0}", ex.Message), ex.TargetSite.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

    End Try


  End Sub
  Private Sub OnStateChange(ByVal NewState As Mod_MAin.E_State)
    _state = NewState
  End Sub
  Public Sub Close()
    _CloseThread = True
    ' Waits at most two seconds; State is set to Stop even if the thread is still running.
    _ExecThread.Join(2000)
    _state = E_State.Stop
    PrintServer.CloseBackgroundprinting()
  End Sub
  Public Sub ShowDebugwindow()
    Dim frm As New FRM_PrintserverTest
    frm.ProgMdbPath = PrintServer.progMdbPath
    frm.LoadData()
    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

    End If
    frm.Dispose()
  End Sub


  Public Function DoWork(ByVal Losname As String, ByVal Teilenummer As Int16) As Boolean
    Return PrintServer.DoWork(Losname, Teilenummer)
  End Function
  Public Sub EttikettNachdrucken(ByVal Losname As String, ByVal Teilenummer As Int16, ByVal Druckdaten As String, ByVal NaechstesEttiketMitRahmen As Boolean)
    ' The frame flag is set before the reprint so that this reprint call can use it.
    PrintServer.NaechstesEttiketMitRahmen = NaechstesEttiketMitRahmen
    PrintServer.EttikettNachdrucken(Losname, Teilenummer, Druckdaten)
  End Sub

End Class
