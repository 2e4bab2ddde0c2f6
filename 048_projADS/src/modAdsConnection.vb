Imports System.Security.Principal

''' <summary>
''' Globals of the ADS library that the shared modADS (linked from 022) does not hold: the
''' application path given to the last connection, that connection, and the TwinCAT /
''' XMLDataSvr versions assigned to the user group.
''' </summary>
Module modAdsConnection
    Friend appPath As String = Application.StartupPath
    Friend cAds As AdsConnection
    Friend isTwinCATVersion As Integer = 2 'Version, die der UserGroup zugeordnet ist
    Friend isXMLDataSvrVersion As Integer = 0 'Version, die der UserGroup zugeordnet ist

    ''' <summary>
    ''' A library cannot restart the program elevated, so it only reports the role.
    ''' </summary>
    Friend Function isAdmin() As Boolean
        Try
            Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
        End Try
        Return False
    End Function
End Module
