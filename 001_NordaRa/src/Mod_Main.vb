''' <summary>
''' Holds application-wide objects, created once when the module is first used, together with global
''' flags and two events. Other code raises those events through the On... subs, because RaiseEvent
''' works only inside the declaring module.
''' </summary>
Public Module Mod_Main
    Public Texte As New CLS_Sprachresourcen
    Public Settings As New CLS_Settings
    Public Log As New CLS_Log
    Public Notifyer As New FRM_Notifyer
    Public Passworthandling As New CLS_PasswortHandling
    Public Event ChangeMessageBit(ByVal State As Boolean)
    Public StabSortModeRohlaenge As Boolean
    Public FoerderrichtungVonRechtsNachLinksFuerPaint As Boolean
    Public RemoteUpdateIsRunning As Boolean
    Public Event UpdateResteverwaltung()
    Public EinfahrMode As Boolean
    Public WithEvents PrintServer As CLS_PrintserverSchnittstelle
    Public Etiketten As New CLS_ResteEtikett
    Public CloseWithoutPromt As Boolean

    Public dataServerModus As E_MachineID = E_MachineID.BRALANOR

    <Serializable()> _
    Public Enum E_MachineID
        BRALANOR = 0
        SZA = 1
        SBZ = 2
        ZA = 3
        ''' <summary>
        ''' ALL is 999, outside the consecutive 0 to 3 range of the single machines.
        ''' </summary>
        ALL = 999
    End Enum


    Public Enum E_State
        Undefined = 0
        [Stop] = 1
        Running = 2
        Busy = 2
    End Enum

    Public Sub OnChangeMessageBit(ByVal States As Boolean)
        RaiseEvent ChangeMessageBit(States)
    End Sub

    Public Sub OnUpdateResteverwaltung()
        RaiseEvent UpdateResteverwaltung()
    End Sub

End Module
