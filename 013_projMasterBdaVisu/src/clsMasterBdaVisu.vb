Option Explicit On
Option Infer Off
''' <summary>
''' Entry of the master BDA dashboard for the launcher (019): one frmMasterBdaVisu on the given BDA
''' object, shown again on every call.
''' </summary>
Public Class clsMasterBdaVisu
   Private fMaster As frmMasterBdaVisu

   Public Sub New(ByRef cBda As projNetBDA.clsNetBDA)
      fMaster = New frmMasterBdaVisu(cBda)
   End Sub

   Public Sub ShowDataMenu(Optional ByVal showMaximized As Boolean = False)
      fMaster.ShowMenue(Nothing, showMaximized)
   End Sub
End Class
