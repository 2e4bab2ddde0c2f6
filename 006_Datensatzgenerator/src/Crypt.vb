Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Management
Public NotInheritable Class Crypt

    Private TripleDes As New Security.Cryptography.TripleDESCryptoServiceProvider
    Private Function _Initialisieren() As String

        Dim VolumeSerial As String = String.Empty
        Dim wmiObject As ManagementObject = Nothing

        Dim LW As String = IO.Path.GetPathRoot(Application.StartupPath)

        Dim Drive As String = LW.Replace("\", "")

        Dim Abfrage As String = "SELECT VolumeSerialNumber FROM Win32_LogicalDisk Where Name = '" & Drive & "'"
        Using wmiQuery As New ManagementObjectSearcher(Abfrage)
            Using wmiCollection As ManagementObjectCollection = wmiQuery.Get()
                For Each wmiObject In wmiCollection
                    VolumeSerial = Convert.ToString(wmiObject("VolumeSerialNumber"))
                Next
            End Using
        End Using

        Dim Wert As String = VolumeSerial

        TripleDes.Key = TruncateHash(Wert, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("0815", TripleDes.BlockSize \ 8)

        Return VolumeSerial
    End Function

    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()

        Dim sha1 As New SHA1CryptoServiceProvider

        ' Hash the key.  
        Dim keyBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash.  
        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    Public Function EncryptData(ByVal InputText As String) As String

        ' Convert the plaintext string to a byte array.  
        Dim plaintextBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(InputText)

        ' Create the stream.  
        Dim ms As New System.IO.MemoryStream
        ' Create the encoder to write to the stream.  
        Dim encStream As New CryptoStream(ms, _
        TripleDes.CreateEncryptor(), _
        System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.  
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        encStream.FlushFinalBlock()

        ' Convert the encrypted stream to a printable string.  
        Return Convert.ToBase64String(ms.ToArray)


    End Function

    Public Function DecryptData(ByVal encryptedtext As String) As String

        ' Convert the encrypted text string to a byte array.  
        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

        ' Create the stream.  
        Dim ms As New System.IO.MemoryStream
        ' Create the decoder to write to the stream.  
        Dim decStream As New CryptoStream(ms, _
        TripleDes.CreateDecryptor(), _
        System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.  
        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        decStream.FlushFinalBlock()

        ' Convert the plaintext stream to a string.  
        Return System.Text.Encoding.Unicode.GetString(ms.ToArray)

    End Function

    Public Function _ValidateCopy() As Boolean
        Dim VolumeSerial As String = _Initialisieren()
        Dim Inhalt() As String
        Dim AnzeigeText As String = "Datensatzgenerator"
        If IO.File.Exists(Application.StartupPath & "\Data\Dongle.key") Then
            Inhalt = IO.File.ReadAllLines(Application.StartupPath & "\Data\Dongle.key")
            For i = 0 To Inhalt.Count - 1
                Try
                    Dim VDecrypt As String = DecryptData(Inhalt(i))
                    If VDecrypt = AnzeigeText Then
                        Return True
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        Return False
    End Function

End Class
