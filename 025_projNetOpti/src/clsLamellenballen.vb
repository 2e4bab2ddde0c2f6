''' <summary>
''' Stab-Definition
''' </summary>
Class clsLamellenballen
    ' LOKALE KOPIE
    Private conf As clsNetOpti.struct_config

    ' INHALTE

    ' Anzahl von Lamellen (Positionen)
    Public AnzahlLamellen As Short
    ' LängeLamellen
    Public Lamellenlaenge As Double   'Lamellenlaenge

    Public teileNr As Integer                   ' ArtikelNr, dazu gehören 1 bis n Profile/Stäbe

    Public AnzahlGeschnitten As Short            ' Anzahl wie Oft Zugabe eingeschnitten wurde
    Public StahlAnwahl As Integer
    Public stahlLaenge As Integer               ' Stablänge
    Public defVerschnitt As Integer
    Public aktVerschnitt As Integer
    Public anschnitt As Integer
    Public anKombi As String
    Public abKombi As String
    Public anFolgeKombi As String
    Public abFolgeKombi As String
    '///////////////////////////////////////////////////////////////////////////
    ' Name:         New
    ' Beschreibung: Übernehme/kopiere Konfigurations-/Steuerdaten
    '               ins Klassenmodul
    '   Input/Output 
    '               configData - Konfigurationsdaten
    '///////////////////////////////////////////////////////////////////////////
    Public Sub New(configdata As clsNetOpti.struct_config)
        ' struct_config is a Structure, so this stores a copy of it. Later changes to the caller's
        ' configuration are not seen here.
        conf = configdata
    End Sub

    ''' <summary>
    ''' Only the part number, steel settings, cut offset and cut combinations are taken over.
    ''' AnzahlLamellen, Lamellenlaenge, AnzahlGeschnitten, aktVerschnitt and conf keep this bar's
    ''' own values.
    ''' </summary>
    Public Sub copy(ByRef cb As clsLamellenballen)
        Me.teileNr = cb.teileNr
        Me.StahlAnwahl = cb.StahlAnwahl
        Me.stahlLaenge = cb.stahlLaenge
        Me.defVerschnitt = cb.defVerschnitt

        Me.anschnitt = cb.anschnitt
        Me.anKombi = cb.anKombi
        Me.abKombi = cb.abKombi
        Me.anFolgeKombi = cb.anFolgeKombi
        Me.abFolgeKombi = cb.abFolgeKombi
    End Sub

End Class
