''' <summary>
''' Two-number division exercise. The group holds the divisor first and the dividend second (as
''' BasicDivision and MixedBasicOps generate them); the exercise shows dividend ÷ divisor = quotient.
''' </summary>
Public Class BasicDivisionExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = 3
        NumberGroup.Solution.DecimalValue = NumberGroup.Numbers(1).DecimalValue / NumberGroup.Numbers(0).DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(1).Currency
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.DecimalPadding = NumberGroup.VerticalOrientation
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' The base writes the first number as value1; the dividend takes that place here.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        MyBase.RefreshStructureFormat(font, color, keyColor)
        Labels("value1").Text = NumberGroup.Numbers(1).FormattedValue
        Labels("value2").Text = NumberGroup.Numbers(0).FormattedValue
        Labels("value1").CalculateDimensions()
        Labels("value2").CalculateDimensions()
    End Sub

    ''' <summary>
    ''' The multiplication editor, relabelled, takes the divisor and the dividend; a divisor of 0
    ''' is refused: the old divisor is kept.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New BasicMultiplicationEditor
        editor.Label1.Text = "Divisor:"
        editor.Label2.Text = "Dividend:"
        Dim divisor As MyMath.Number = NumberGroup.Numbers(0)
        Dim oldDivisor As Long = divisor.GeneratedValue
        Dim oldPlaces As Integer = divisor.DecimalPlaces
        If Not EditNumbers(Me, editor, editor.GroupBox1, editor.TextBoxArray) Then Return False
        If divisor.DecimalValue = 0 Then
            MsgBox("The divisor can't be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            divisor.GeneratedValue = oldDivisor
            divisor.DecimalPlaces = oldPlaces
            divisor.ModifiedValue = CDec(divisor.GeneratedValue)
            divisor.SetDecimalFormatting()
        End If
        CalculateSolution()
        Return True
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim e As BasicDivisionExercise = CType(Me.MemberwiseClone(), BasicDivisionExercise)
        Return CType(Clone(e), BasicDivisionExercise)
    End Function

End Class
