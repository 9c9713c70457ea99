Namespace Algebra
''' <summary>
''' Edits the pattern list of the Equations - Defined Variable set, and of Equations I with
''' SolveForVariable: the list and buttons of AdvancedOps.PatternsEditor, with patterns that hold
''' the variable v. Preview shows the selected pattern filled with numbers and a variable value
''' from the set's range (for Equations I as the equation to solve).
''' </summary>
Public Class EquationsDefinedVariablePatternsEditor
    Inherits AdvancedOps.PatternsEditor

    Public Shadows Property MaxDecimalPlaces As Integer
    Public Property LimitFractionalSolutions As Boolean
    Public Property LimitNegativeSolutions As Boolean
    Public Property VariableLetter As String = "n"
    Public Property PreventConsecutiveSymbols As Boolean
    Public Property DotForMultiplication As Boolean
    Public Property SolveForVariable As Boolean

    Public Sub New()
        PatternCharacters = "vnde()[]{}*/+- ="
        RequiredCharacters = "v"
        PatternHint = "A pattern holds v (the variable), n (number), d (decimal), e (exponent), + - * / and ( ) [ ] { }."
    End Sub

    Protected Overrides Sub ShowPreview(pattern As String)
        Dim variableValue As Integer
        If SolveForVariable Then
            Using preview As New FormExpressionPreview With {.MyExpression = CreateSampleExpression(pattern, variableValue)}
                preview.ShowDialog(Me)
            End Using
            Exit Sub
        End If
        Using preview As New FormDefinedVariableExpressionPreview
            preview.MyExpression = CreateSampleExpression(pattern, variableValue)
            preview.DefinedVariableInstructions = "Evaluate the expression when " & VariableLetter & " = " & variableValue & "."
            preview.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The pattern with random numbers from RangeLow to RangeHigh, solved and laid out in the
    ''' message-box font. variableValue gets the value given to the variable.
    ''' </summary>
    Friend Overloads Function CreateSampleExpression(pattern As String, ByRef variableValue As Integer) As EquationsDefinedVariableExpression
        Dim expression As New EquationsDefinedVariableExpression With {.Pattern = pattern, .MaxDecimalPlaces = MaxDecimalPlaces,
            .VariableLetter = VariableLetter, .DotForMultiplication = DotForMultiplication, .PreventConsecutiveSymbols = PreventConsecutiveSymbols, .SolveForVariable = SolveForVariable}
        Dim low As Integer = Math.Min(RangeLow, RangeHigh)
        Dim high As Integer = Math.Max(RangeLow, RangeHigh)
        variableValue = FormWorkspace.MyRandom.Next(low, high + 1)
        expression.ParsePattern(variableValue, low, high, MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 1), MyMath.Utilities.GetExponents(Exponents, 1))
        expression.SetParseValue()
        expression.CalculateSolution()
        expression.SetDisplayValue()
        expression.Refresh(Font, Color.Black, Color.Red)
        expression.SetLocationLeft(4, 0, 0, 0)
        expression.SetLocationTop(4)
        Return expression
    End Function

End Class
End Namespace
