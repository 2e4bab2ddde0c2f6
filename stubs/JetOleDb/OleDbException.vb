' Stand-in for System.Data.OleDb.OleDbException (Jet provider): the error of a failed Jet
' operation, carrying the message of the SQLite error underneath.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    <Serializable>
    Public NotInheritable Class OleDbException
        Inherits DbException

        Friend Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
            HResult = &H80004005
        End Sub

        Friend Shared Function From(ex As Exception) As OleDbException
            If TypeOf ex Is OleDbException Then Return DirectCast(ex, OleDbException)
            Return New OleDbException(ex.Message, ex)
        End Function

        ''' <summary>The provider's errors: the one error underneath, its code as NativeError.</summary>
        Public ReadOnly Property Errors As List(Of OleDbError)
            Get
                Dim code As Integer = 0
                If TypeOf InnerException Is Runtime.InteropServices.ExternalException Then code = DirectCast(InnerException, Runtime.InteropServices.ExternalException).ErrorCode
                Return New List(Of OleDbError) From {New OleDbError With {.Message = Message, .NativeError = code}}
            End Get
        End Property

    End Class

    Public NotInheritable Class OleDbError
        Public Property Message As String
        Public Property NativeError As Integer
    End Class

End Namespace
