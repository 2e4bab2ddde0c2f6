' Keeps colPrinter, a Collection of the names of the printers installed on the machine, which
' getInstalledPrinter rebuilds from PrinterSettings.InstalledPrinters.
Imports System.Drawing.Printing

Module modPrinter
    '*********************************************************************************************
    '*  04.12.2008
    '*  Installed printers
    '*********************************************************************************************
    Friend colPrinter As New Collection

    'Get installed Printer
    Private Sub getInstalledPrinter()
        'Local Variable
        Dim li_j As Integer
        Dim ls_printerName As String

        ' A fresh Collection replaces the old one, so names of printers removed since the last
        ' call do not remain.
        colPrinter = New Collection

        For li_j = 0 To PrinterSettings.InstalledPrinters.Count - 1
            ls_printerName = PrinterSettings.InstalledPrinters.Item(li_j)
            Try
                ' The name is also the key; a duplicate key throws and the empty Catch skips it,
                ' so each name is stored once.
                colPrinter.Add(ls_printerName, ls_printerName)
            Catch ex As Exception
            End Try
        Next li_j

    End Sub

End Module
