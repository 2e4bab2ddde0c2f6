Module modTcXMLDataSvr
    'WIRD ÜBER REGISTER eingetragen
    Friend tcTestSvr As Object
    Friend regTcServer As Boolean = False


End Module
