Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports projFIp.FiBAPInfo_new
Imports System.IO

Module modAB_StreamDBG
#Region "Funktionen für Serialisation / Deserialisierung aller globalen Variablen für Debugging"
    ''' <summary>
    ''' Writes obj to fn with BinaryFormatter and replaces any existing file, so every type in the
    ''' graph must be serializable. The stream is closed in Finally and errors are rethrown.
    ''' </summary>
    Public Sub SerialiseObj(ByVal obj As Object, ByVal fn As String)
        ' To serialize the object, 
        ' you must first open a stream for writing. 
        ' In this case, use a file stream.
        Dim fs As New FileStream(fn, FileMode.Create)

        Try
            Dim formatter As IFormatter = New BinaryFormatter()

            '.NET serialization
            formatter.Serialize(fs, obj)


            ' ALWAYS make sure you close the file (Dispose of it). Otherwise,
            ' the file will stay locked, and you could get an error such as:
            ' "This file is being used by another process..."

        Catch
            Throw
        Finally
            fs.Close()
        End Try
    End Sub

    Public Function DeserialiseObj(ByVal fn As String) As Object
        ' The file is opened before Try, so a missing file throws here with no stream to close.
        Dim fs As New FileStream(fn, FileMode.Open)

        Dim formatter As IFormatter = New BinaryFormatter()
        Dim obj As Object
        ' Deserialize the object from the file and 
        ' assign the reference to the local variable.
        '.Net Deserialisation
        Try
            ' The caller must cast the result to its real type.
            obj = CType(formatter.Deserialize(fs), Object)

        Catch
            Throw
        Finally
            fs.Close()

        End Try

        Return obj
    End Function
#End Region

End Module
