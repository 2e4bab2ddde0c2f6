' TEMPORARY (helper Start): until 033 compiles. Remove.
Namespace Global.dalleRiaEditConvertData
    Public Class clsABEditConvertData
        Public Sub ShowDataMenu(Optional ByVal b As Boolean = False)
        End Sub
        Public Sub close()
        End Sub
    End Class
End Namespace
