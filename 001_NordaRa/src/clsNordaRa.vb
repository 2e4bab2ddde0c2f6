''' <summary>
''' Entry class the program creates by its ProgId (setting EarlyInit3Class in ProjectSettings):
''' initApp registers the user function NordaRa~LoadDataFile; the data server then watches
''' Settings.DataServerPath and answers that user function, and the QUAMEVEX server answers the PLC.
''' </summary>
<System.Runtime.InteropServices.ProgId("NordaRa.clsNordaRa")>
Public Class clsNordaRa
    Public DataServer As SYRINEX_DataServer
    Public QuamevexServer As SYRINEX_Quamevex_Server

    Public Sub New()
        initApp()
        DataServer = New SYRINEX_DataServer
        QuamevexServer = New SYRINEX_Quamevex_Server
    End Sub
End Class
