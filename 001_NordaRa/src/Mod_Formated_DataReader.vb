' Reads one named column from the current row of an OleDbDataReader into a typed variable, with
' one overload per target type, chosen by the type of the ByRef argument. Each overload resolves
' the name to an ordinal and turns DBNull into a default value; otherwise it calls the matching
' typed getter, and it returns True whenever it does not throw. Any failure, from an unknown field
' name to a type mismatch, is rethrown as a new Exception. Its message carries the field name, the
' column's database type, the target type and the original message; the original exception itself
' is not attached.
Imports System.Data.OleDb

Module MOD_Formated_DataReader

    ''' <summary>
    ''' Null text comes back as an empty string, not Nothing.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As String) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetString(Ordinal)
            Else
                ReturnValue = ""
            End If
            Return True
        Catch ex As Exception
            ' The target type is named via GetType(String) because ReturnValue may be Nothing
            ' here, and calling GetType on it would throw inside the handler.
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, GetType(String).Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The typed getters do not convert, so the column must already be 16-bit. A column of another
    ''' integer width fails and is reported through the message below.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Short) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetInt16(Ordinal)
            Else
                ReturnValue = 0
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' DBNull reads as 0, so afterwards a stored zero and a missing value cannot be told apart.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Byte) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetByte(Ordinal)
            Else
                ReturnValue = 0
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Example: a column reported as Int16 read through this overload makes GetInt32 throw, and the
    ''' message then names Int16 as DatenbankType and Int32 as RückgabeType.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Integer) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetInt32(Ordinal)
            Else
                ReturnValue = 0
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Needs a 64-bit integer column; DBNull gives 0L.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Long) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetInt64(Ordinal)
            Else
                ReturnValue = 0L
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' GetFloat expects a single-precision column; double columns belong with the Double overload.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Single) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetFloat(Ordinal)
            Else
                ReturnValue = 0.0F
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Only double-precision columns fit here; DBNull gives 0.0.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Double) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetDouble(Ordinal)
            Else
                ReturnValue = 0.0R
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' DBNull reads as False, the same as a stored false.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Boolean) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetBoolean(Ordinal)
            Else
                ReturnValue = False
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other overloads, DBNull yields the current time rather than a fixed value, so two
    ''' reads of the same null field return different dates.
    ''' </summary>
    Public Function FormatedDataReader(ByVal dr As OleDbDataReader, ByVal Fieldname As String, ByRef ReturnValue As Date) As Boolean
        Dim Ordinal As Integer
        Try
            Ordinal = dr.GetOrdinal(Fieldname)
            If Not dr.IsDBNull(Ordinal) Then
                ReturnValue = dr.GetDateTime(Ordinal)
            Else
                ReturnValue = Date.Now
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("[64] Fehler FormatedDataReader bei Feld ""{0}"". DatenbankType={1}  RückgabeType={2}{3}{4}", Fieldname, dr.GetFieldType(Ordinal).Name, ReturnValue.GetType.Name, vbCrLf, ex.Message))
        End Try
    End Function

End Module
