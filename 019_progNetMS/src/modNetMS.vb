' Holds application-wide shared state for the program: the settings object, the central connection
' builder, one field per linked component, and Boolean flags any code can read or set. It also
' offers two helpers, one that builds a Jet OLE DB connection string and one that ends the
' application.
Imports projNetProd
Imports valroLix
Imports projNetProfil
Imports projNetBDA
Imports ProjNetMain

Module modNetMS
    Public appPath As String
    'properties configuration
    Public projSettings As clsMySettings
    'public instance of connSetting Builder (central)
    Public cBuild As clsConnBuilder

    ''' <summary>
    ''' Declared WithEvents, so any Handles clauses on cProd events follow whichever instance is
    ''' assigned here.
    ''' </summary>
    Public WithEvents cProd As clsNetProd
    Public cProdEx As clsProdExplorer
    Public cProf As clsNetProfil
    Public cBda As clsNetBDA
    Public cConvData As projShowKonvertData.clsUserForm
    Public cEditConvData As dalleRiaEditConvertData.clsABEditConvertData
    Public cMasterBDA As projMasterBdaVisu.clsMasterBdaVisu
    Public cInpMaintenance As fenbeFen.clsABInpMaintenance
    Public cWebServiceAlmetra As projWebServiceAlmetra.clsWebServiceAlmetra
    Public cMS As clsNetMS

    Public flagSilent As Boolean
    Public flagEnde As Boolean
    Public flagStop As Boolean
    Public flagMaschdat As Boolean
    Public flagApp As Boolean
    Public flagNoLoad As Boolean
    Public flagProfil As Boolean
    Public flagNachF As Boolean
    Public flagBDA As Boolean
    Public flagBDAwithFixPausen As Boolean
    Public flagProdInput As Boolean
    Public flagProdEnable As Boolean
    Public flagReorderJob As Boolean
    Public flagProdExplorer As Boolean
    Public flagConvData As Boolean
    Public flagMasterBDA As Boolean
    Public flagInpMaintenance As Boolean
    Public flagWebServiceAlmetra As Boolean

    ''' <summary>
    ''' Wraps the file path unchanged, e.g. C:\d\x.mdb gives Provider=Microsoft.Jet.OLEDB.4.0;Data
    ''' Source=C:\d\x.mdb;Persist Security Info=False; ByRef is not used to change the argument.
    ''' </summary>
    Public Function getConString(ByRef fileName As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
        fileName & ";Persist Security Info=False"
    End Function

    ''' <summary>
    ''' Application.Exit asks every message loop to end and closes its forms; any exception is
    ''' swallowed, so callers never see a failure.
    ''' </summary>
    Public Sub stopMe()
        Try
            Application.Exit()
        Catch ex1 As Exception

        End Try

    End Sub
End Module
