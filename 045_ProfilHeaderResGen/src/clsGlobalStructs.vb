''' <summary>
''' Structures shared by the forms of the tool.
''' </summary>
Public Class clsGlobalStructs
    ' Struktur der aktuell geöffneten Datei: Ordner, voller Pfad, Dateiname und Ladeart
    ' (1 = csv-Dateien, 2 = Access-Datenbank, wie die Filterposition im Öffnen-Dialog)
    Public Structure actual_Fileinfo
        Dim path As String
        Dim fullPath As String
        Dim fileName As String
        Dim loadSelection As Integer
    End Structure
End Class
