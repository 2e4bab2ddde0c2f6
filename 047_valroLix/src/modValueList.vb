Imports C1.Win.C1TrueDBGrid
Imports projFIp.FiBAPInfo_new
''' <summary>
''' Has no members and only carries the naming rule for resource entries.
''' </summary>
Module modValueList

#Region "Ressource-Formular frmForm allgemeinen Ressourcekonstanten und Basisfunktionen FNR_***"

    '-- FormRes
    '-----------------
    'Grundsätzlich sollte dabei tbname.column rein übernommen werden, wenn die Tabellen nicht als Synonyme eingetragen sind

#End Region

End Module
