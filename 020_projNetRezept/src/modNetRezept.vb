Imports ProjNetMain

Module modNetRezept
    Friend app As clsAppData
    Friend cRezept As clsNetRezept
    Friend fRezept As frmRezept
    Friend fRezeptList As frmRezeptList
    ' Min and Max of the recipe parameters, under "rezept.Min.<VarSubName>" and "rezept.Max.<VarSubName>".
    Friend minMaxSettings As clsMySettings
    ' The folder of the recipe files; the master recipe lies in its subfolder Ref.
    Friend rezPath As String

    ''' <summary>
    ''' The layer of a function button (setFktButtonText's shift): the plain F-keys.
    ''' </summary>
    Friend Enum btnTyp
        enabled = 0
    End Enum
End Module
