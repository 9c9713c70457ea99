Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Numeration
''' <summary>
''' Two numbers, the factor list of each and their greatest common factor.
''' </summary>
Public Class GreatestCommonFactorValueSet
    Inherits NumberPairValueSet

    Public Property Factors1 As String = String.Empty
    Public Property Factors2 As String = String.Empty

    Public Overrides Sub CalculateSolution()
        Factors1 = Utilities.GetFactors(Value1, True)
        Factors2 = Utilities.GetFactors(Value2, True)
        Solution = Utilities.NumberToCurrentCultureFormat(CommonFactor())
    End Sub

End Class
End Namespace
