Namespace Fractions
''' <summary>
''' One exercise with two mixed numbers: Fraction1, the Operation ("addition", "subtraction",
''' "multiplication" or "division"), Fraction2, and the Solution.
''' </summary>
Public Class MixedOperationsValueSet
    Inherits TwoFractionsValueSet

    Public Property Operation As String = "addition"

    Public Sub New()
        MyBase.New("operation")
    End Sub

    Protected Overrides Property KindText As String
        Get
            Return Operation
        End Get
        Set(value As String)
            Operation = value
        End Set
    End Property

    ''' <summary>
    ''' The result in lowest terms as a mixed number: 2 2/3 + 1 2/3 gives 4 1/3.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Select Case Operation
            Case "subtraction"
                Solution = Fraction1 - Fraction2
            Case "multiplication"
                Solution = Fraction1 * Fraction2
            Case "division"
                Solution = Fraction1 / Fraction2
            Case Else
                Solution = Fraction1 + Fraction2
        End Select
        Solution.Normalize(True)
    End Sub

End Class
End Namespace
