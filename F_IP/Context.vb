Imports System.Collections.Generic

''' <summary>
''' Called by Expression.Eval with a List(Of String) of the variable names the context does not
''' hold. It may insert them and evaluate again; its return value becomes the result of Eval.
''' </summary>
Public Delegate Function MissingVarFuncCall(missingVars As Object) As Object

''' <summary>
''' The variables of the formulas (names without regard to case, e.g. "PH", "@TIEFE", "&amp;Tiefe",
''' "$Profilhoehe") and the callback for variables it does not hold.
''' </summary>
Public Class Context
    Private vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private initMissingVarFunc As MissingVarFuncCall
    Friend missingVarFunc As MissingVarFuncCall

    Public Sub New(missingVarFunc As MissingVarFuncCall)
        initMissingVarFunc = missingVarFunc
        Me.missingVarFunc = missingVarFunc
    End Sub

    ''' <summary>Adds the variable, or gives an existing one the new value.</summary>
    Public Sub InsertVar(name As String, value As Object)
        vars(name.Trim) = value
    End Sub

    ''' <summary>Changes the value of a variable that was inserted before.</summary>
    Public Sub SetVar(name As String, value As Object)
        If Not vars.ContainsKey(name.Trim) Then
            Throw New ArgumentException("Unknown variable: " & name)
        End If
        vars(name.Trim) = value
    End Sub

    ''' <summary>The value of the variable, Nothing when it is not held.</summary>
    Public Function GetVarValue(name As String) As Object
        Dim value As Object = Nothing
        vars.TryGetValue(name.Trim, value)
        Return value
    End Function

    Friend Function ContainsVar(name As String) As Boolean
        Return vars.ContainsKey(name)
    End Function

    ''' <summary>Removes all variables.</summary>
    Public Sub ResetVars()
        vars.Clear()
    End Sub

    ''' <summary>Back to the state after New: no variables, the callback given to New.</summary>
    Public Sub Reset()
        vars.Clear()
        missingVarFunc = initMissingVarFunc
    End Sub

    ''' <summary>Sets the callback for missing variables; Nothing switches it off.</summary>
    Public Sub SetMissingVarFuncCall(missingVarFunc As MissingVarFuncCall)
        Me.missingVarFunc = missingVarFunc
    End Sub
End Class
