' Returns the given text as it is, optionally filled in by String.Format or wrapped in a new
' Exception.
Option Strict On
Option Explicit On

Imports System.Data.OleDb

<CLSCompliant(True)> Public Class CLS_Sprachresourcen

    Default Public ReadOnly Property Item(ByVal Deutsch As String) As String
        Get
            Return Deutsch
        End Get
    End Property

    ''' <summary>
    ''' Item("{0} of {1}", 3, 5) returns "3 of 5"; a placeholder index with no matching argument
    ''' makes String.Format throw a FormatException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Deutsch As String, ByVal ParamArray Arg() As Object) As String
        Get
            Return String.Format(Me.Item(Deutsch), Arg)
        End Get
    End Property

    Public Function AsString(ByVal Deutsch As String, ByVal ParamArray Arg() As Object) As String
        Return Me.Item(Deutsch, Arg)
    End Function

    Public Function AsException(ByVal Deutsch As String, ByVal ParamArray Arg() As Object) As Exception
        Return New Exception(Me.Item(Deutsch, Arg))
    End Function

    ''' <summary>
    ''' Skips String.Format, so literal braces in the message survive.
    ''' </summary>
    Public Function AsException(ByVal Deutsch As String) As Exception
        Return New Exception(Me.Item(Deutsch))
    End Function

End Class
