Namespace Fractions
''' <summary>
''' One division exercise: Fraction1 divided by Fraction2, and its Solution. The whole number is
''' held as a Fraction with only its whole part; Task tells which operand it is.
''' </summary>
Public Class DivisionWholeNumbersValueSet
    Inherits TwoFractionsValueSet

    ''' <summary>
    ''' RemoveWholePart (0) puts the whole number first, in Fraction1; 1 puts the fraction first.
    ''' </summary>
    Public Enum Tasks
        RemoveWholePart
    End Enum

    Public Property Task As Tasks

    Public Sub New()
        MyBase.New("task")
    End Sub

    Protected Overrides Property KindText As String
        Get
            Return CStr(CInt(Task))
        End Get
        Set(value As String)
            Task = CType(CInt(value), Tasks)
        End Set
    End Property

    ''' <summary>
    ''' The quotient in lowest terms as a mixed number: 3 divided by 2/5 gives 7 1/2.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Solution = Fraction1 / Fraction2
        Solution.Normalize(True)
    End Sub

End Class
End Namespace
