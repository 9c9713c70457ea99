Namespace Fractions
''' <summary>
''' One multiplication exercise: Fraction1 times Fraction2, and its Solution. The whole number is
''' held as a Fraction with only its whole part. Task 0 puts the fraction first ("3/4 of 8"), 1
''' puts the whole number first.
''' </summary>
Public Class MultiplicationXWholeNumbersValueSet
    Inherits TwoFractionsValueSet

    Public Property Task As Integer

    Public Sub New()
        MyBase.New("task")
    End Sub

    Protected Overrides Property KindText As String
        Get
            Return CStr(Task)
        End Get
        Set(value As String)
            Task = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' The product in lowest terms as a mixed number: 3/4 of 8 gives 6, 2/3 of 5 gives 3 1/3.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Solution = Fraction1 * Fraction2
        Solution.Normalize(True)
    End Sub

End Class
End Namespace
