''' <summary>
''' Hidden helper form that clsNetProd creates once; it is never shown.
''' </summary>
Friend Class frmRefresh
    Inherits System.Windows.Forms.Form
End Class
