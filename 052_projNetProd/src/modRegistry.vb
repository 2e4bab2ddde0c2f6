Imports Microsoft.Win32
Imports ProjNetMain.mod_Sql

Module modRegistry

  ''' <summary>
  ''' Reads a string value below the machine control's branch in HKLM, read-only. A missing key, a
  ''' missing value or any error gives "".
  ''' </summary>
  Friend Function readOptionRegistry(ByVal path As String, ByVal key As String) As String
    Dim KH As RegistryKey
    readOptionRegistry = ""
    Try
      KH = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, False)
      readOptionRegistry = ""
      readOptionRegistry = KH.GetValue(key)
      If readOptionRegistry = Nothing Then readOptionRegistry = ""
      KH.Close()
    Catch ex As Exception
      readOptionRegistry = ""
    End Try
  End Function

  ''' <summary>
  ''' Writes value as a string, creating the key when it is missing. Writing below HKLM needs write
  ''' rights there. Returns 0 when written and -1 on a failure, as 050's and 051's copies do.
  ''' </summary>
  Friend Function writeOptionRegistry(ByVal path As String, ByVal key As String, ByVal value As String) As Long
    Dim KH As RegistryKey
    Dim test As String = ""
    writeOptionRegistry = False
    Try
      KH = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, True)
      If KH Is Nothing Then KH = Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\" & path)
      KH.SetValue(key, value)
      KH.Close()
    Catch ex As Exception
      test = ""
      writeOptionRegistry = -1
    End Try
  End Function

End Module
