''' <summary>
''' Two-number multiplication exercise: the multiplicand, the multiplier and their product.
''' </summary>
Public Class BasicMultiplicationExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = 2
        ' The solution is the product of the two decimal values, for example 2.5 * 4 = 10.
        NumberGroup.Solution.DecimalValue = NumberGroup.Numbers(0).DecimalValue * NumberGroup.Numbers(1).DecimalValue
        ' The currency comes from the multiplicand only.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        ' The number of decimal places is taken from the product itself, not from the two factors.
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.DecimalPadding = NumberGroup.VerticalOrientation
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New BasicMultiplicationEditor
        ' If the edit fails, it returns without working out the solution again; the Using block
        ' releases the editor on both returns.
        If Not EditNumbers(Me, editor, editor.GroupBox1, editor.TextBoxArray) Then Return False
        CalculateSolution()
        Return True
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim e As BasicMultiplicationExercise = CType(Me.MemberwiseClone(), BasicMultiplicationExercise)
        Return CType(Clone(e), BasicMultiplicationExercise)
    End Function

End Class
