Namespace Operations.PriceRules
#Region ".Calculator"
''' <summary>
''' Holds only the error text of the last CalcString call, so one instance should not be shared
''' between concurrent calculations.
''' </summary>
Public Class Calculator
#Region ".Declarations"
    ''' <summary>
    ''' Counted separately for each bracketed part and for the outer expression. The eighth
    ''' operation in one part throws.
    ''' </summary>
    Private Const MAXOPERATIONS As Integer = 7
    Private m_calculationError As String
#End Region

#Region ".Properties"
    Public ReadOnly Property CalculationError() As String
        Get
            Return m_calculationError
        End Get
    End Property
#End Region

#Region ".Constructor"
    Public Sub New()
        m_calculationError = String.Empty
    End Sub
#End Region

#Region ".Public methods"
     
    ''' <summary>
    ''' Calculate string expression
    ''' </summary>
    ''' <param name="expr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcString(ByVal expr As String) As Double

        Dim Ps As Integer
        Dim bracket As Integer
        Dim CalcTotal As Double = Nothing
        m_calculationError = String.Empty
        expr = Trim(expr)

        If InStr(expr, "(") Then
            Ps = 1
            While InStr(expr, "(")
                ' A "(" is still present but no ")" follows it.
                If Ps > Len(expr) Then
                    m_calculationError = "The expression is missing a parenthesis"
                    Throw New Exception
                End If
                Select Case Mid(expr, Ps, 1)
                    Case "("
                        bracket = Ps
                    Case ")"
                        ' bracket is 0 here, so this ")" has no "(" before it.
                        If bracket = Nothing Then
                            m_calculationError = "The expression is missing a parenthesis"
                            Throw New Exception
                        End If
                        Dim bracketValue As Double
                        Dim Pf As Integer = Ps
                        bracketValue = Val(givePrecedence(Mid(expr, bracket + 1, Pf - bracket - 1)))
                        ' Str puts a space before non-negative values ("(2+3)" becomes " 5"). Val
                        ' and GetNumFrom both accept spaces.
                        expr = Left(expr, bracket - 1) & Str(bracketValue) & Right(expr, Len(expr) - Pf)
                        bracket = Nothing
                        Pf = Nothing
                        ' Setting Ps to 0 makes the scan restart at position 1 after each pair is
                        ' replaced. Because bracket keeps the last "(" seen, the innermost pair is
                        ' always resolved first.
                        Ps = Nothing
                End Select

                Ps += 1
            End While
        End If
        If expr <> String.Empty Then

            CalcTotal = Val(givePrecedence(expr))
        Else
            ' Only reached for an empty formula, which has no brackets, so this returns 0.
            Return Ps
        End If

        Return CalcTotal
    End Function
#End Region

#Region ".Private Methods"
    '''<summary>
    ''' Goes recursively through the expression to calculate solvable parts. 
    ''' Precedence is given to the parts coming first.
    '''</summary>
    '''<param name="expr">Expression to be calculated.</param> 
    Private Function givePrecedence(ByVal expr As String) As String
        Dim reducedExpr As String = String.Empty
        Dim Cycles As Integer = 0
        While InStr(expr, "!") Or InStr(expr, "*") Or InStr(expr, "/") Or InStr(expr, "^") _
              Or InStr(expr, "+") Or InStr(expr, "-") Or InStr(expr, "\") Or InStr(expr, "%")
            Cycles += 1
            ' Each cycle resolves exactly one operator. The fixed order is !, ^, /, *, \, %, +, -.
            If InStr(expr, "!") Then
                reducedExpr = solveFor("!", expr)
            ElseIf InStr(expr, "^") Then
                reducedExpr = solveFor("^", expr)
            ElseIf InStr(expr, "/") Then
                reducedExpr = solveFor("/", expr)
            ElseIf InStr(expr, "*") Then
                reducedExpr = solveFor("*", expr)
            ElseIf InStr(expr, "\") Then
                reducedExpr = solveFor("\", expr)
            ElseIf InStr(expr, "%") Then
                reducedExpr = solveFor("%", expr)
            ElseIf InStr(expr, "+") Then
                reducedExpr = solveFor("+", expr)
            ElseIf InStr(expr, "-") Then
                reducedExpr = solveFor("-", expr)
            End If
            ' solveFor returns empty when only a signed number such as "-5" is left. Without this
            ' exit, the "-" would keep the loop running until the operation limit throws.
            If reducedExpr = String.Empty Then Exit While
            If Cycles > MAXOPERATIONS Then Throw New Exception("Incorect formula or too many operations.")
            expr = reducedExpr
        End While
        Return expr
    End Function

    '''<summary>
    ''' Performs solving for given sign and expression.
    '''</summary>
    '''<param name="sign">Sign, for which we are going to solve.</param> 
    '''<param name="expr">Expression to be calculated.</param> 
    Private Function solveFor(ByVal sign As String, ByVal expr As String) As String
        Dim temp As String = String.Empty
        Dim Ps As Integer = 1
        Dim Pf As Integer = InStr(expr, sign)

        'if the current operator is +/- and the number prior to it is negative solver offset 
        'this is needed because we have to consider only 2 numbers near the expression: eg 1.1 *(3 +3) * 3 + (-1) 
        'to combine the 2 if's below will return an offset for the operator as "++"

        If sign <> "!" AndAlso (sign = "+" Or sign = "-") Then

            Dim delim As String = GetNumFrom(1, expr) 'if 1.1*(2+3) - 123 then the current delimiter is 1.1, case: -1
            'if the operator is the only one that remains then stop.
            If Len(delim) = Len(expr) Then Return String.Empty
            'temp will store the current operand with its sign
            temp = GetNumFrom(Len(delim) + 1, expr)
            ' The sign of the second operand picks the operation, so + and - run left to right.
            ' Example "2-3": delim "2", temp "-3", sign "-", Eval("3", "-", "2") gives "-1".
            Select Case Math.Sign(Val(temp))
                Case -1
                    sign = "-"
                Case 1
                    sign = "+"
            End Select
            'minor offset
            Pf = InStr(Len(delim), expr, sign)
            Dim rightOperandEnd As Integer = Pf + Len(GetNumFrom(Pf + 1, expr))
            temp = Eval(GetNumFrom(Pf + 1, expr), sign, delim)
            expr = Left(expr, Ps - 1) & temp & Right(expr, Len(expr) - rightOperandEnd)
            Return expr

        Else

            For n = Pf - 1 To 1 Step -1
                Dim delim As String = Mid(expr, n, 1)
                ' Walks left from the operator to find where the left operand starts. Digits,
                ' spaces, dots and the exponent letter belong to it.
                If (Asc(delim) >= 48 And Asc(delim) <= 58) Or delim = " " Or delim = "." Or LCase(delim) = "e" Then
                    'n is already on the right place
                    temp = delim & temp
                Else
                    If (delim = "-" Or delim = "+") And n - 1 > 0 Then
                        If LCase(Mid(expr, n - 1, 1)) = "e" Then   'check for E like 3.1E-3
                            temp = delim & temp
                        Else
                            Ps = n + 1
                            ' Ends the For loop after this pass.
                            n = 1 'exit
                        End If
                    Else
                        Ps = n + 1
                        n = 1 'exit
                    End If
                End If
            Next
            If Trim(temp) <> String.Empty Then
                If sign = "!" Then
                    ' Only whole numbers get a factorial. Otherwise "*Error*" comes back, and Val
                    ' reads it as 0 at the caller.
                    If Int(Val(temp)) <> Val(temp) Then
                        m_calculationError = "Factorial error"
                        Return "*Error*"
                    Else
                        ' The factorial is postfix, so only the "!" itself is removed after the
                        ' operand.
                        expr = Left(expr, Ps - 1) & Str(fact(Val(temp))) & Right(expr, Len(expr) - Pf)
                        Return expr
                    End If
                End If
                ' Position of the last character of the right operand. Everything up to it is
                ' replaced by the result.
                Dim rightOperandEnd As Integer = Pf + Len(GetNumFrom(Pf + 1, expr))
                temp = Eval(GetNumFrom(Pf + 1, expr), sign, temp)
                expr = Left(expr, Ps - 1) & temp & Right(expr, Len(expr) - rightOperandEnd)
            Else
                Return String.Empty
            End If

        End If

        Return expr
    End Function

    '''<summary>
    ''' GetNumFrom is used for getting numbers from expression
    '''</summary>
    '''<param name="Pos">The position from which we are going to start collecting data.</param> 
    '''<param name="expr">Expression for which the function will be applied.</param> 
    Private Function GetNumFrom(ByVal Pos As Integer, ByVal expr As String) As String
        Dim temp As String = String.Empty
        If Pos <= Len(expr) Then
            For n = Pos To Len(expr)
                Dim actChar As String = Mid(expr, n, 1)
                If (Asc(actChar) >= 48 And Asc(actChar) <= 58) Or actChar = " " Or actChar = "." _
                Or ((actChar = "-" Or actChar = "+") And Trim(temp) = String.Empty) Then
                    temp &= actChar
                Else
                    If LCase(actChar) = "e" Then
                        ' The exponent part is read by a nested call, so its sign is kept. Example
                        ' "3.1e-3+1" gives "3.1E-3".
                        temp += "E" + GetNumFrom(n + 1, expr)
                        n = Len(expr)
                    End If
                    n = Len(expr)
                End If
            Next n
            Return temp
        End If
        Return String.Empty
    End Function

    '''<summary>
    ''' Performs calculation between two numbers.
    '''</summary>
    '''<param name="temp">Current Number to operate with.</param> 
    '''<param name="sign">Operator.</param> 
    '''<param name="prevExpr">Previous Number.</param> 
    Private Function Eval(ByVal temp As String, ByVal sign As String, ByVal prevExpr As String) As String
        Dim actResult As String = String.Empty
        Select Case sign
            Case "+"
                actResult = Str(Val(prevExpr) + Val(temp))
            Case "-"
                actResult = Str(Val(prevExpr) - Val(temp))
            Case "*"
                actResult = Str(Val(prevExpr) * Val(temp))
            Case "/"
                ' A zero divisor gives "0", not infinity or an exception. The same holds for \ and
                ' %.
                If Val(temp) = Nothing Then actResult = "0" Else actResult = Str(Val(prevExpr) / Val(temp))
            Case "^"
                actResult = Str(Val(prevExpr) ^ Val(temp))
            Case "\"
                ' Truncates toward zero: 7 \ 2 gives 3, -7 \ 2 gives -3.
                If Val(temp) = Nothing Then actResult = "0" Else actResult = Str(Math.Truncate(Val(prevExpr) / Val(temp)))
            Case "%"
                ' Mod works on the fractional values: 7.5 % 2 gives 1.5.
                If Val(temp) = Nothing Then actResult = "0" Else actResult = Str(Val(prevExpr) Mod Val(temp))
            Case Else
                actResult = String.Empty
        End Select
        Return actResult
    End Function

    ''' <summary>
    ''' Factorial function
    ''' </summary>
    ''' <param name="num">The number.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fact(ByVal num As Integer) As Double
        ' 0 and negative input return 1, since the loop never runs. fact(5) returns 120.
        Dim Result As Double = 1
        Dim Last As Integer = num
        num = 1
        While num <= Last
            Result *= num
            num += 1
        End While
        Return Result
    End Function
#End Region
End Class

#End Region
End Namespace
