''' <summary>
''' Makes a tree node captioned with the label, a colon, a space and the value.
''' </summary>
Module MOD_GetNodeName

    Public Function GetNodeName(ByVal Deutsch As String, ByVal Value As String) As TreeNode
        Return New TreeNode(Deutsch & ": " & Value)
    End Function

End Module
