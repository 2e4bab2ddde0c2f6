''' <summary>
''' Entry class the program creates by its ProgId (setting EarlyInit2Class in ProjectSettings; 019
''' holds one as cConvData): it registers the user function KonvertData~showKonvertData and creates
''' the form it shows.
''' </summary>
<System.Runtime.InteropServices.ProgId("projShowKonvertData.clsUserForm")>
Public Class clsUserForm
    Public Sub New()
        initApp()
    End Sub
End Class
