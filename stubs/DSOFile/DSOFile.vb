' Stand-in for the DSOFile COM library (dsofile.dll, OLE document properties). ProjNetMain's
' regDsoFile only checks that the class can be created by its ProgId; with it, no registration
' (regsvr32) is attempted.
Namespace DSOFile

    Public Interface OleDocumentProperties
    End Interface

    <System.Runtime.InteropServices.ProgId("DSOFile.OleDocumentProperties")>
    Public Class OleDocumentPropertiesClass
        Implements OleDocumentProperties
    End Class

End Namespace
