''' <summary>
''' Declares the frmRefresh form; this class body adds no members.
''' </summary>
Friend Class frmRefresh

End Class
