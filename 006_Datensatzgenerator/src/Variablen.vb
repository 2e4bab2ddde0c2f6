''' <summary>
''' Holds the program's shared state as public module fields that any form or module can read and
''' write without qualification: file names and paths, cut IDs and angles, steel selection values,
''' sort settings, display labels for the cut types, and flags such as Form2_show, which Form2
''' clears when it closes. Some fields carry defaults, such as the dataset file name, the startup
''' path and a starting barcode of 10000000. _ACADColour is a 257 by 3 array, indexed 0 to 256 and 0
''' to 2.
''' </summary>
Module Variablen

    'Standartwerte

    Public Pfad_Dataset As String = "dataset1.xml"
    Public AppPath As String = Application.StartupPath
    Public safeName As String
    Public ersetzen(9) As String
    Public Current_DataSet As String = "Neues Projekt"
    Public oncutid As Integer
    Public offcutid As Integer
    Public Winkel_ID As Int16 = 0
    Public AnWinkel As Double
    Public AbWinkel As Double
    Public KappAn As Double
    Public KappAb As Double
    Public PfadDatensatz As String
    Public PfadDatenbank As String
    Public PfadProd As String
    Public ATName As String
    Public VarStahlanwahl As Integer
    Public VarStahlNr As String
    Public VarStahllaenge As Double
    Public VarStahleinschubtiefe As Double
    Public _Marker As Boolean = False
    Public _XMark As Boolean = False
    Public _XMarkPos As Double = 0
    Public _QuamevexRangeMin As Integer = 0
    Public _QuamevexRangeMax As Integer = 0
    Public _TempQuamevexList As New List(Of Integer)
    Public _Barcode As Integer = 10000000
    Public Form2_show As Boolean
    Public FormToDo_show As Boolean
    Public _SortHauptfach As Integer
    Public _SortNebenfach As Integer
    Public _SortWagen As Integer
    Public _FormRangeShow As Boolean
    Public _Cut45 As String = "45°"
    Public _Cut90 As String = "90°"
    Public _CutSpitz As String = "Spitz"
    Public _Cut4 As String = "Kapp 4"
    Public _Cut5 As String = "Kapp 5"
    Public _CutZwischen As String = "0° - 90°"
    Public _CopyValid As Boolean = False
    Public _ZeichnenProfil As Boolean = False
    Public _ACADColour(256, 2) As Integer
End Module
