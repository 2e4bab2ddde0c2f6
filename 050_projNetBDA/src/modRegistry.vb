''' <summary>
''' Reads and writes string settings under a fixed base key in HKEY_LOCAL_MACHINE, with the caller's
''' path appended to it. Both methods catch every exception, so reading then yields an empty string
''' and writing yields -1.
''' </summary>
Module modRegistry

#Region "read/write reference AG"

    Friend Function readOptionRegistry(ByVal path As String, ByVal key As String) As String
        ' ''' <summary>
        ' ''' liest aktuelle Konfiuration aus der Registry
        ' ''' </summary>
        ' ''' <remarks></remarks>
        Dim keyValue As String = ""
        Dim regTWinCAThive As Microsoft.Win32.RegistryKey
        Try

            Dim strPath As String = "Software\Beckhoff\TWinCat-Application\"

            ' When the subkey does not exist OpenSubKey returns Nothing, GetValue then throws, and
            ' the Catch turns that into an empty string.
            regTWinCAThive = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strPath & path, False)

            keyValue = ""
            keyValue = regTWinCAThive.GetValue(key)

            If keyValue = Nothing Then keyValue = ""

            regTWinCAThive.Close()

        Catch ex As Exception
            keyValue = ""
        End Try

        Return keyValue

    End Function

    ''' <summary>
    ''' Returns 0 if the write succeeded and -1 if it failed.
    ''' </summary>
    Friend Function writeOptionRegistry(ByVal path As String, ByVal key As String, ByVal value As String) As Long

        Dim regTWinCAThive As Microsoft.Win32.RegistryKey

        Dim keyValue As String = ""
        Dim response As Long = 0
        Try

            Dim strPath As String = "Software\Beckhoff\TWinCat-Application\"

            ' An existing subkey is opened for writing but never created, so a missing path, like
            ' missing write rights on this hive, ends in -1.
            regTWinCAThive = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strPath & path, True)

            regTWinCAThive.SetValue(key, value)

            regTWinCAThive.Close()

        Catch ex As Exception
            keyValue = ""
            response = -1
        End Try

        Return response

    End Function

#End Region


End Module
