''' <summary>
''' Two-number subtraction exercise: the first number of the group is the minuend, the second the
''' subtrahend, and the solution their difference.
''' </summary>
Public Class BasicSubtractionExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = 1
        NumberGroup.Solution.DecimalValue = NumberGroup.Numbers(0).DecimalValue - NumberGroup.Numbers(1).DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Padded decimals line up in the vertical layout only.
        NumberGroup.Solution.DecimalPadding = NumberGroup.VerticalOrientation
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' The addition editor, relabelled, takes the minuend and the subtrahend.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New BasicAdditionEditor
        editor.Label1.Text = "Minuend:"
        editor.Label2.Text = "Subtrahend:"
        If Not EditNumbers(Me, editor, editor.GroupBox1, editor.TextBoxArray) Then Return False
        CalculateSolution()
        Return True
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim e As BasicSubtractionExercise = CType(Me.MemberwiseClone(), BasicSubtractionExercise)
        Return CType(Clone(e), BasicSubtractionExercise)
    End Function

End Class
