''' <summary>
''' Holds the one log object of the program. clsConnBuilder creates it at start-up.
''' </summary>
Module modLogdatei
    Friend cLog As clsLogdatei
End Module
