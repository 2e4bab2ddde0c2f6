''' <summary>
''' Declares two Friend fields, configFile and startAdmin, visible throughout the assembly.
''' </summary>
Module modPublic
    Friend configFile As String
    Friend startAdmin As Boolean

End Module
