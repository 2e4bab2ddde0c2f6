''' <summary>
''' Holds the user list of the program. clsConnBuilder creates it at start-up.
''' </summary>
Module modUserList
    Friend cUser As clsUserList

    ''' <summary>
    ''' LockResize column of a user: none lets the user size screens and splitters, locked fixes them.
    ''' </summary>
    Public Enum lockResize
        none = 0
        locked = 1
    End Enum
End Module
