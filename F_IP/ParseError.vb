''' <summary>
''' An error of a formula: a syntax error found by ChangeExpression/New, or an error of Eval
''' (missing variable, division by zero, wrong function call). position is the 0-based character
''' position in the formula, length the length of the faulty part.
''' </summary>
Public Class ParseError
    Inherits Exception

    Public ReadOnly Property Position As Integer
    Public ReadOnly Property Length As Integer

    Public Sub New(message As String, position As Integer, length As Integer)
        MyBase.New(message)
        Me.Position = position
        Me.Length = length
    End Sub
End Class
