''' <summary>
''' Entry class the program creates by its ProgId (setting EarlyInit1Class in ProjectSettings): it
''' registers the user functions DRE~showHandEingabe, DRE~showProdData and DRE~showKonvertData and
''' creates the forms they show.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsEvdaNia.clsEvdaNia")>
Public Class clsEvdaNia
    Public Sub New()
        initApp()
    End Sub
End Class
