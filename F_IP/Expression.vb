' Parses a formula text into a tree of Node objects once, then computes that tree on each Eval
' against the variables of a Context. ChangeExpression runs Tokenize and then the recursive
' descent from ParseCompare down to ParsePrimary, which turns the token objects themselves into
' tree nodes; tokens and tokIdx are the parser's cursor and matter only during that call. Eval
' walks the tree through EvalNode and EvalFunc. It treats each missing variable as 0 so that all
' of them are gathered in one pass, and only then hands their names to the Context's callback.
' Both phases report their own errors as ParseError objects in Errors.
Imports System.Collections.Generic
Imports System.Globalization

''' <summary>
''' A formula, parsed by New/ChangeExpression and computed by Eval against a Context.
''' Grammar (without regard to case):
'''   formula    = additive [ ("=" | "&lt;&gt;" | "&lt;" | "&gt;" | "&lt;=" | "&gt;=") additive ]   (1 when true, else 0)
'''   additive   = term { ("+" | "-") term }
'''   term       = unary { ("*" | "/") unary }
'''   unary      = ("-" | "+") unary | power
'''   power      = primary [ "^" unary ]                  (right-associative, -2^2 = -4)
'''   primary    = number | variable | function "(" formula { (";" | ",") formula } ")" | "(" formula ")"
'''   number     = digits [ ("." | ",") digits ]          ("2.5" and "2,5" are both 2.5)
'''   variable   = ["@" | "&amp;" | "$"] letter { letter | digit | "_" | "." }
'''   functions  ABS, INT, ROUND(x[;digits]), SQRT, SIN, COS, TAN (degrees), MIN, MAX, IF(cond;then;else)
''' Syntax errors go to Errors when the formula is set; Eval adds its own errors and then returns Nothing.
''' </summary>
Public Class Expression
    ''' <summary>
    ''' One class serves as both token and tree node: Tokenize makes "n", "v" and "o" (operator)
    ''' tokens plus one "e" end token, and the parser changes the same objects into "b", "u" and "f"
    ''' nodes by setting Kind and filling Args. Pos and Len are the 0-based span in the text that
    ''' error messages point at.
    ''' </summary>
    Private Class Node
        Public Kind As Char          ' "n" number, "v" variable, "f" function, "u" unary minus, "b" binary
        Public Op As String
        Public Value As Double
        Public Args As New List(Of Node)
        Public Pos As Integer
        Public Len As Integer
    End Class

    ''' <summary>
    ''' Minimum and maximum argument count of each function, checked in ParsePrimary;
    ''' Integer.MaxValue marks an open upper end and turns the error text into "at least 1".
    ''' </summary>
    Private Shared ReadOnly funcs As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase) From {
        {"ABS", {1, 1}}, {"INT", {1, 1}}, {"ROUND", {1, 2}}, {"SQRT", {1, 1}},
        {"SIN", {1, 1}}, {"COS", {1, 1}}, {"TAN", {1, 1}},
        {"MIN", {1, Integer.MaxValue}}, {"MAX", {1, Integer.MaxValue}}, {"IF", {3, 3}}}

    Private ctx As Context
    Private text As String = ""
    Private root As Node
    Private tokens As List(Of Node)
    Private tokIdx As Integer

    ''' <summary>
    ''' ChangeExpression clears this list but Eval only appends to it, so calling Eval repeatedly
    ''' piles up entries unless the caller clears them.
    ''' </summary>
    Public ReadOnly Property Errors As New List(Of ParseError)

    Public Sub New(context As Context)
        ctx = context
    End Sub

    Public Sub New(expression As String, context As Context)
        ctx = context
        ChangeExpression(expression)
    End Sub

    ''' <summary>Sets and parses a new formula; the errors of the former one are dropped.</summary>
    Public Sub ChangeExpression(expression As String, Optional context As Context = Nothing)
        If context IsNot Nothing Then ctx = context
        Errors.Clear()
        root = Nothing
        ' A Nothing formula is kept as "" so that later Substring and IndexOf calls on text are
        ' possible.
        text = If(expression, "")
        Try
            tokens = Tokenize(text)
            tokIdx = 0
            ' An empty or whitespace-only text yields only the end token.
            If tokens(0).Kind = "e"c Then
                Throw New ParseError("Expression is empty", 0, 0)
            End If
            Dim n As Node = ParseCompare()
            ' Tokens left over after a complete formula are an error, e.g. "2 3" gives "Unexpected
            ' '3' at position 3".
            If tokens(tokIdx).Kind <> "e"c Then
                Throw Unexpected(tokens(tokIdx))
            End If
            ' root is set only after a full parse succeeds, so after any syntax error Eval returns
            ' Nothing.
            root = n
        Catch ex As ParseError
            Errors.Add(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Computes the formula as Double. Variables the context lacks are added to Errors; then the
    ''' context's callback gets their names and its return value is returned, without callback
    ''' Nothing. Any other error also gives Nothing.
    ''' </summary>
    Public Function Eval() As Object
        If root Is Nothing Then
            ' The error is added only when none is listed yet, so a failed parse keeps its single
            ' message; an Expression made with New(context) and never given a formula gets
            ' "Expression is empty".
            If Errors.Count = 0 Then Errors.Add(New ParseError("Expression is empty", 0, 0))
            Return Nothing
        End If
        Dim missing As New List(Of String)
        Dim result As Double
        Try
            result = EvalNode(root, missing)
            ' NaN or infinity is an error only when no variable is missing, because the 0
            ' placeholders for missing variables can cause it themselves.
            If (Double.IsNaN(result) Or Double.IsInfinity(result)) AndAlso missing.Count = 0 Then
                Throw New ParseError("Result is not a number", 0, text.Length)
            End If
        Catch ex As ParseError
            Errors.Add(ex)
            Return Nothing
        Catch ex As Exception
            ' Other exceptions, such as ROUND with a digit count outside 0 to 15, are recorded
            ' with a span covering the whole formula.
            Errors.Add(New ParseError(ex.Message, 0, text.Length))
            Return Nothing
        End Try
        If missing.Count > 0 Then
            For Each name As String In missing
                ' Each name was cut from text, so IndexOf finds its first occurrence, matched
                ' without regard to case.
                Errors.Add(New ParseError("Unknown variable: " & name, text.IndexOf(name, StringComparison.OrdinalIgnoreCase), name.Length))
            Next
            If ctx.missingVarFunc IsNot Nothing Then
                ' The callback gets the List(Of String) as Object, and its return value is passed
                ' on unchanged, so Eval may return something other than a Double.
                Return ctx.missingVarFunc(missing)
            End If
            Return Nothing
        End If
        Return result
    End Function

    Private Function EvalNode(n As Node, missing As List(Of String)) As Double
        Select Case n.Kind
            Case "n"c
                Return n.Value
            Case "v"c
                If Not ctx.ContainsVar(n.Op) Then
                    ' A missing variable counts as 0, so evaluation goes on and collects every
                    ' missing name once, without regard to case; "@AB*@ab" lists "@AB" a single
                    ' time.
                    If Not missing.Exists(Function(s) String.Equals(s, n.Op, StringComparison.OrdinalIgnoreCase)) Then missing.Add(n.Op)
                    Return 0
                End If
                Return ToNumber(ctx.GetVarValue(n.Op), n)
            Case "u"c
                Return -EvalNode(n.Args(0), missing)
            Case "f"c
                Return EvalFunc(n, missing)
        End Select
        ' Any other node is binary. Both operands are evaluated before the operator is applied, so
        ' only IF skips a branch.
        Dim a As Double = EvalNode(n.Args(0), missing)
        Dim b As Double = EvalNode(n.Args(1), missing)
        Select Case n.Op
            Case "+" : Return a + b
            Case "-" : Return a - b
            Case "*" : Return a * b
            Case "/"
                If b = 0 AndAlso missing.Count = 0 Then Throw New ParseError("Division by zero", n.Pos, n.Len)
                ' With a variable missing, the divisor may be a placeholder 0, so 0 is returned
                ' instead of an error.
                Return If(b = 0, 0, a / b)
            Case "^" : Return Math.Pow(a, b)
            ' Comparisons use exact Double equality and yield 1 or 0, which IF then reads as true
            ' or false.
            Case "=" : Return If(a = b, 1, 0)
            Case "<>" : Return If(a <> b, 1, 0)
            Case "<" : Return If(a < b, 1, 0)
            Case ">" : Return If(a > b, 1, 0)
            Case "<=" : Return If(a <= b, 1, 0)
            ' The parser builds binary nodes only for the listed operators, so this branch is
            ' ">=".
            Case Else : Return If(a >= b, 1, 0)
        End Select
    End Function

    Private Function EvalFunc(n As Node, missing As List(Of String)) As Double
        If n.Op = "IF" Then
            ' Only the chosen branch is evaluated: "IF(1>2;1/0;20)" gives 20 without a division
            ' error.
            Return EvalNode(n.Args(If(EvalNode(n.Args(0), missing) <> 0, 1, 2)), missing)
        End If
        Dim v As New List(Of Double)
        For Each a As Node In n.Args
            v.Add(EvalNode(a, missing))
        Next
        Select Case n.Op
            Case "ABS" : Return Math.Abs(v(0))
            Case "INT" : Return Math.Floor(v(0))
            ' AwayFromZero makes ROUND(2.5) 3 instead of the default banker's result 2. The digit
            ' count is CInt of the second argument.
            Case "ROUND" : Return Math.Round(v(0), If(v.Count > 1, CInt(v(1)), 0), MidpointRounding.AwayFromZero)
            Case "SQRT"
                If v(0) < 0 AndAlso missing.Count = 0 Then Throw New ParseError("SQRT of a negative number", n.Pos, n.Len)
                ' Abs applies only when a placeholder 0 from a missing variable made the argument
                ' negative; a negative argument otherwise throws just above.
                Return Math.Sqrt(Math.Abs(v(0)))
            ' Arguments are in degrees: SIN(30) computes sin(30·π/180) = 0.5.
            Case "SIN" : Return Math.Sin(v(0) * Math.PI / 180)
            Case "COS" : Return Math.Cos(v(0) * Math.PI / 180)
            Case "TAN" : Return Math.Tan(v(0) * Math.PI / 180)
            ' funcs requires at least one argument, so v is never empty here.
            Case "MIN" : Return v.Min()
            Case Else : Return v.Max()
        End Select
    End Function

    ''' <summary>A variable's value as number: numbers as they are, texts with "." or "," as decimal separator.</summary>
    Private Function ToNumber(value As Object, n As Node) As Double
        Dim d As Double
        If TypeOf value Is String Then
            ' Commas become dots before an invariant parse, so the text "12,5" gives 12.5.
            If Double.TryParse(CStr(value).Trim.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
        ElseIf TypeOf value Is IConvertible AndAlso Not TypeOf value Is DBNull Then
            Try
                Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Catch ex As Exception
            End Try
        End If
        ' Reached for Nothing, DBNull, unparsable text and non-convertible values; Eval catches
        ' the error and returns Nothing.
        Throw New ParseError("Variable " & n.Op & " is not a number", n.Pos, n.Len)
    End Function

    ' ---- parser ----

    Private Function Tokenize(s As String) As List(Of Node)
        Dim l As New List(Of Node)
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            Dim t As New Node With {.Pos = i}
            If Char.IsWhiteSpace(c) Then
                i += 1
                Continue While
            ElseIf Char.IsDigit(c) Then
                Dim j As Integer = i
                While j < s.Length AndAlso Char.IsDigit(s(j))
                    j += 1
                End While
                ' A "." or "," belongs to the number only when a digit follows it, so MAX(1,2) is
                ' read as MAX(1.2) with a single argument. A space after the comma, as in "max(4,
                ' 7 ,2)", keeps the arguments apart.
                If j + 1 < s.Length AndAlso (s(j) = "."c Or s(j) = ","c) AndAlso Char.IsDigit(s(j + 1)) Then
                    j += 1
                    While j < s.Length AndAlso Char.IsDigit(s(j))
                        j += 1
                    End While
                End If
                t.Kind = "n"c
                t.Value = Double.Parse(s.Substring(i, j - i).Replace(",", "."), CultureInfo.InvariantCulture)
                i = j
            ElseIf Char.IsLetter(c) Or c = "_"c Or ((c = "@"c Or c = "&"c Or c = "$"c) AndAlso i + 1 < s.Length AndAlso (Char.IsLetter(s(i + 1)) Or s(i + 1) = "_"c)) Then
                Dim j As Integer = i + 1
                While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) Or s(j) = "_"c Or s(j) = "."c)
                    j += 1
                End While
                t.Kind = "v"c
                t.Op = s.Substring(i, j - i)
                i = j
            ElseIf i + 1 < s.Length AndAlso (s.Substring(i, 2) = "<>" Or s.Substring(i, 2) = "<=" Or s.Substring(i, 2) = ">=") Then
                t.Kind = "o"c
                t.Op = s.Substring(i, 2)
                i += 2
            ElseIf "+-*/^()=<>;,".IndexOf(c) >= 0 Then
                t.Kind = "o"c
                ' Commas are stored as ";" so that both separate function arguments through
                ' IsOp(";").
                t.Op = If(c = ","c, ";", c.ToString)
                i += 1
            Else
                Throw New ParseError("Unexpected character '" & c & "' at position " & (i + 1), i, 1)
            End If
            t.Len = i - t.Pos
            l.Add(t)
        End While
        ' The end token is a sentinel: the parser may always read tokens(tokIdx) without a bounds
        ' check, since it never moves past this token.
        l.Add(New Node With {.Kind = "e"c, .Op = "", .Pos = s.Length})
        Return l
    End Function

    Private Function Unexpected(t As Node) As ParseError
        If t.Kind = "e"c Then Return New ParseError("Unexpected end of expression", t.Pos, 0)
        Return New ParseError("Unexpected '" & text.Substring(t.Pos, t.Len) & "' at position " & (t.Pos + 1), t.Pos, t.Len)
    End Function

    Private Function IsOp(ParamArray ops() As String) As Boolean
        Return tokens(tokIdx).Kind = "o"c AndAlso Array.IndexOf(ops, tokens(tokIdx).Op) >= 0
    End Function

    ''' <summary>
    ''' The operator token itself becomes the node, so errors such as division by zero point at the
    ''' operator's position.
    ''' </summary>
    Private Function Binary(op As Node, a As Node, b As Node) As Node
        op.Kind = "b"c
        op.Args.Add(a)
        op.Args.Add(b)
        Return op
    End Function

    Private Function ParseCompare() As Node
        Dim n As Node = ParseAdditive()
        ' Only one comparison is allowed: in "1<2<3" the second "<" is left over and reported as
        ' unexpected.
        If IsOp("=", "<>", "<", ">", "<=", ">=") Then
            Dim op As Node = tokens(tokIdx)
            tokIdx += 1
            n = Binary(op, n, ParseAdditive())
        End If
        Return n
    End Function

    Private Function ParseAdditive() As Node
        Dim n As Node = ParseTerm()
        ' The loop makes operators left-associative: "10-4-3" becomes (10-4)-3 = 3.
        While IsOp("+", "-")
            Dim op As Node = tokens(tokIdx)
            tokIdx += 1
            n = Binary(op, n, ParseTerm())
        End While
        Return n
    End Function

    Private Function ParseTerm() As Node
        Dim n As Node = ParseUnary()
        While IsOp("*", "/")
            Dim op As Node = tokens(tokIdx)
            tokIdx += 1
            n = Binary(op, n, ParseUnary())
        End While
        Return n
    End Function

    Private Function ParseUnary() As Node
        ' A sign binds more loosely than "^": "-2^2" parses as -(2^2) = -4. A unary plus is simply
        ' dropped.
        If IsOp("-", "+") Then
            Dim op As Node = tokens(tokIdx)
            tokIdx += 1
            Dim a As Node = ParseUnary()
            If op.Op = "+" Then Return a
            op.Kind = "u"c
            op.Args.Add(a)
            Return op
        End If
        Dim n As Node = ParsePrimary()
        If IsOp("^") Then
            Dim op As Node = tokens(tokIdx)
            tokIdx += 1
            ' The right operand is parsed by ParseUnary, which makes "^" right-associative
            ' ("2^3^2" = 2^9 = 512) and allows a sign ("2^-1" = 0.5).
            n = Binary(op, n, ParseUnary())
        End If
        Return n
    End Function

    Private Function ParsePrimary() As Node
        Dim t As Node = tokens(tokIdx)
        If t.Kind = "n"c Then
            tokIdx += 1
            Return t
        End If
        If t.Kind = "v"c Then
            tokIdx += 1
            If Not IsOp("(") Then Return t
            Dim fn As Integer() = Nothing
            If Not funcs.TryGetValue(t.Op, fn) Then
                Throw New ParseError("Unknown function: " & t.Op, t.Pos, t.Len)
            End If
            t.Kind = "f"c
            ' The name is upper-cased so that EvalFunc's Select Case matches calls written as
            ' "max(...)".
            t.Op = t.Op.ToUpperInvariant
            Do
                ' The first pass steps over "(", each later pass over ";". "ABS()" therefore fails
                ' with "Unexpected ')'".
                tokIdx += 1
                t.Args.Add(ParseCompare())
            Loop While IsOp(";")
            Expect(")")
            ' The argument count is checked after ")" has been read: "SQRT(1;2)" gives "expects
            ' 1", ROUND gives "1 to 2" and MIN "at least 1".
            If t.Args.Count < fn(0) Or t.Args.Count > fn(1) Then
                Throw New ParseError("Function " & t.Op & " expects " & If(fn(1) = Integer.MaxValue, "at least " & fn(0), If(fn(0) = fn(1), fn(0).ToString, fn(0) & " to " & fn(1))) & " argument(s)", t.Pos, t.Len)
            End If
            Return t
        End If
        If IsOp("(") Then
            tokIdx += 1
            Dim n As Node = ParseCompare()
            Expect(")")
            Return n
        End If
        Throw Unexpected(t)
    End Function

    Private Sub Expect(op As String)
        If Not IsOp(op) Then
            ' At the end of the text the message is "Missing ')'" with length 0, as for "PH*(2+3".
            If tokens(tokIdx).Kind = "e"c Then Throw New ParseError("Missing '" & op & "'", tokens(tokIdx).Pos, 0)
            Throw Unexpected(tokens(tokIdx))
        End If
        tokIdx += 1
    End Sub
End Class
