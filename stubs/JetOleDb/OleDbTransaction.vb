' Stand-in for System.Data.OleDb.OleDbTransaction (Jet provider): an SQLite transaction.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbTransaction
        Inherits DbTransaction

        Private ReadOnly conn As OleDbConnection
        Private ReadOnly inner As SqliteTransaction
        Private ReadOnly level As IsolationLevel

        Friend Sub New(connection As OleDbConnection, transaction As SqliteTransaction, isolationLevel As IsolationLevel)
            conn = connection
            inner = transaction
            level = isolationLevel
        End Sub

        ''' <summary>
        ''' This still returns the connection after Commit or Rollback, where the real class returns
        ''' Nothing.
        ''' </summary>
        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return conn
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return conn
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return level
            End Get
        End Property

        Public Overrides Sub Commit()
            inner.Commit()
            conn.ActiveTransaction = Nothing
        End Sub

        Public Overrides Sub Rollback()
            inner.Rollback()
            conn.ActiveTransaction = Nothing
        End Sub

    End Class

End Namespace
