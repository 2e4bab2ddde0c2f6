''' <summary>
''' Entry class the program creates by its ProgId (setting EarlyInit3Class in ProjectSettings):
''' initApp registers the user function NordaRa~LoadDataFile; the data server then watches
''' Settings.DataServerPath and answers that user function, the QUAMEVEX server answers the PLC and
''' the print server (Mod_Main.PrintServer) prints labels until the program ends. The user function
''' Shell~ShowCOMObject~NordaRa.clsNordaRa~&lt;method&gt; reaches this instance's Show methods.
''' </summary>
<System.Runtime.InteropServices.ProgId("NordaRa.clsNordaRa")>
Public Class clsNordaRa
    Public DataServer As SYRINEX_DataServer
    Public QuamevexServer As SYRINEX_Quamevex_Server
    Private _Resteverwaltung As Form

    Public Sub New()
        initApp()
        DataServer = New SYRINEX_DataServer
        QuamevexServer = New SYRINEX_Quamevex_Server
        PrintServer = New CLS_PrintserverSchnittstelle
        PrintServer.Start(Settings.Path_Prog)
        AddHandler Application.ApplicationExit, Sub() PrintServer.Close()
    End Sub

    ''' <summary>The offcut management control in a window; closing hides it, as the control stays
    ''' subscribed to UpdateResteverwaltung.</summary>
    Public Sub ShowResteverwaltung()
        If _Resteverwaltung Is Nothing Then
            _Resteverwaltung = New Form With {.Text = Texte("Resteverwaltung"), .Size = New Size(800, 500)}
            _Resteverwaltung.Controls.Add(New CLS_Resteverwaltung With {.Dock = DockStyle.Fill})
            AddHandler _Resteverwaltung.FormClosing, Sub(sender As Object, e As FormClosingEventArgs)
                                                         e.Cancel = e.CloseReason = CloseReason.UserClosing
                                                         If e.Cancel Then _Resteverwaltung.Hide()
                                                     End Sub
        End If
        _Resteverwaltung.Show()
        _Resteverwaltung.Activate()
    End Sub

    ''' <summary>The print server's test window: a lot's label sent to the printer.</summary>
    Public Sub ShowPrintserver()
        PrintServer.ShowDebugwindow()
    End Sub
End Class
