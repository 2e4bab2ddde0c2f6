' Holds the cApp field that the class and both forms share.
Imports ProjNetMain
Module modClsUserForm
    Public WithEvents cApp As clsAppData
End Module
