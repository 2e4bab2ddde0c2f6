' Checks Expression and Context with xUnit: operator precedence, both decimal separators, the
' functions, variables of several kinds, the missing-variable callback and the messages of parse
' and Eval errors. Most cases go through Calc, which fails on any entry in Errors.
Imports System.Collections.Generic
Imports Xunit

Public Class ExpressionTests

    Private Shared Function Calc(formula As String, Optional ctx As Context = Nothing) As Object
        ' Without a given context, a new one without a callback is used, so a missing variable
        ' would show up as an error.
        Dim e As New Expression(formula, If(ctx, New Context(Nothing)))
        Assert.Empty(e.Errors)
        Dim r As Object = e.Eval()
        Assert.Empty(e.Errors)
        Return r
    End Function

    <Theory>
    <InlineData("2+3*4^2", 50.0)>
    <InlineData("(2+3)*4", 20.0)>
    <InlineData("10-4-3", 3.0)>
    <InlineData("12/3/2", 2.0)>
    <InlineData("-2^2", -4.0)>
    <InlineData("2^3^2", 512.0)>
    <InlineData("2^-1", 0.5)>
    <InlineData("2,5*2", 5.0)>
    <InlineData("2.5 * 2", 5.0)>
    <InlineData("1+2=3", 1.0)>
    <InlineData("3<>3", 0.0)>
    <InlineData("2<1+2", 1.0)>
    <InlineData("4>=5", 0.0)>
    Public Sub PrecedenceSeparatorsAndComparisons(formula As String, expected As Double)
        ' The comparison is to 9 decimal places, which absorbs rounding in results such as
        ' SIN(30).
        Assert.Equal(expected, CDbl(Calc(formula)), 9)
    End Sub

    <Theory>
    <InlineData("ABS(-3)", 3.0)>
    <InlineData("INT(-2.5)", -3.0)>
    <InlineData("ROUND(2.5)", 3.0)>
    <InlineData("ROUND(1.2345;2)", 1.23)>
    <InlineData("SQRT(16)", 4.0)>
    <InlineData("SIN(30)", 0.5)>
    <InlineData("COS(60)", 0.5)>
    <InlineData("TAN(45)", 1.0)>
    <InlineData("MIN(4;2,5;7)", 2.5)>
    <InlineData("max(4, 7 ,2)", 7.0)>
    <InlineData("IF(2>1;10;20)", 10.0)>
    <InlineData("IF(1>2;1/0;20)", 20.0)>
    Public Sub Functions(formula As String, expected As Double)
        Assert.Equal(expected, CDbl(Calc(formula)), 9)
    End Sub

    ''' <summary>Variables as 047/053 set them: numbers, DB texts with a comma, the @/&amp;/$ forms.</summary>
    <Fact>
    Public Sub Variables()
        Dim ctx As New Context(Nothing)
        ctx.InsertVar("PH", 60)
        ctx.InsertVar("@TIEFE", "12,5")
        ctx.InsertVar("&Tiefe", 2.0)
        ctx.InsertVar("$Profilhoehe", "1.5")
        ' Names match without regard to case, and the text "12,5" counts as 12.5: 60 + 12.5·2 −
        ' 1.5 = 83.5.
        Assert.Equal(60 + 12.5 * 2 - 1.5, CDbl(Calc("ph + @tiefe*&TIEFE - $Profilhoehe", ctx)), 9)
        ctx.SetVar("PH", 10)
        Assert.Equal(10.0, CDbl(Calc("PH", ctx)))
        Assert.Equal(10, ctx.GetVarValue("ph"))
        Assert.Throws(Of ArgumentException)(Sub() ctx.SetVar("PB", 1))

        ctx.InsertVar("X", DBNull.Value)
        Dim e As New Expression("X+1", ctx)
        Assert.Null(e.Eval())
        ' A DBNull value parses fine but fails in Eval, which returns Nothing with this message.
        Assert.Equal("Variable X is not a number", e.Errors(0).Message)

        ctx.ResetVars()
        Assert.Null(ctx.GetVarValue("PH"))
    End Sub

    ''' <summary>The callback as clsProfilFormeln.findMissingVars uses it.</summary>
    <Fact>
    Public Sub MissingVariableCallback()
        Dim ctx As Context = Nothing
        Dim expr As Expression = Nothing
        Dim asked As List(Of String) = Nothing
        Dim findMissing As MissingVarFuncCall =
            Function(missingVars As Object) As Object
                ' Eval has already added its "Unknown variable" errors before calling here, hence
                ' the Clear. Each name gets its length as value (@AB 3, &XYZ 4), and the callback
                ' switches itself off during the inner Eval so that Eval cannot call it again.
                asked = CType(missingVars, List(Of String))
                For Each n As String In asked
                    ctx.InsertVar(n, n.Length)
                Next
                expr.Errors.Clear()
                ctx.SetMissingVarFuncCall(Nothing)
                Dim r As String = CStr(expr.Eval())
                ctx.SetMissingVarFuncCall(findMissing)
                Return r
            End Function
        ctx = New Context(findMissing)
        ctx.InsertVar("PH", 1)
        expr = New Expression(ctx)
        expr.ChangeExpression("PH + @AB*@AB + &XYZ")
        ' 1 + 3·3 + 4 = 14, returned as the text "14" that the callback produced.
        Assert.Equal(CStr(1 + 9 + 4), expr.Eval())
        ' Names come in the order they first appear, each once.
        Assert.Equal({"@AB", "&XYZ"}, asked)
        Assert.Empty(expr.Errors)

        ' Without callback (047, 011, 051) the missing variable is an error and Eval gives Nothing.
        ctx.Reset()
        ctx.SetMissingVarFuncCall(Nothing)
        expr.ChangeExpression("PH*2")
        Assert.Null(expr.Eval())
        Assert.Equal("Unknown variable: PH", expr.Errors(0).Message)

        ' Reset brings back the callback given to New.
        ctx.Reset()
        ' The restored callback inserts PH with its length 2, so PH*2 gives "4".
        Assert.Equal("4", expr.Eval())
    End Sub

    <Theory>
    <InlineData("PH*(2+3", "Missing ')'")>
    <InlineData("PH*(2+", "Unexpected end of expression")>
    <InlineData("2+*3", "Unexpected '*' at position 3")>
    <InlineData("2 # 3", "Unexpected character '#' at position 3")>
    <InlineData("FOO(1)", "Unknown function: FOO")>
    <InlineData("SQRT(1;2)", "Function SQRT expects 1 argument(s)")>
    <InlineData("", "Expression is empty")>
    Public Sub SyntaxErrors(formula As String, message As String)
        Dim e As New Expression(formula, New Context(Nothing))
        Assert.Equal(message, e.Errors.Single().Message)
        ' Eval after a failed parse returns Nothing and adds nothing, so Errors still holds
        ' exactly one entry.
        Assert.Null(e.Eval())
        e.ChangeExpression("1+1")
        Assert.Empty(e.Errors)
    End Sub

    <Theory>
    <InlineData("1/(2-2)", "Division by zero")>
    <InlineData("SQRT(-4)", "SQRT of a negative number")>
    <InlineData("(-8)^0.5", "Result is not a number")>
    Public Sub EvalErrors(formula As String, message As String)
        Dim e As New Expression(formula, New Context(Nothing))
        ' These formulas parse cleanly and fail only in Eval; for "(-8)^0.5" Math.Pow gives NaN.
        Assert.Empty(e.Errors)
        Assert.Null(e.Eval())
        Assert.Equal(message, e.Errors.Single().Message)
    End Sub
End Class
