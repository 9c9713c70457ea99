Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Numeration
''' <summary>
''' Two numbers, the multiples of each up to their lowest common multiple, and that multiple.
''' </summary>
Public Class LowestCommonMultipleValueSet
    Inherits NumberPairValueSet

    Public Property Multiples1 As String = String.Empty
    Public Property Multiples2 As String = String.Empty

    Public Overrides Sub CalculateSolution()
        Dim a As Integer = CommonFactor()
        ' With a zero value there is no common multiple.
        Dim lcm As Integer = If(a = 0, 0, (Math.Abs(Value1) \ a) * Math.Abs(Value2))
        Multiples1 = If(lcm = 0, String.Empty, Utilities.GetMultiples(Value1, lcm \ Math.Abs(Value1)))
        Multiples2 = If(lcm = 0, String.Empty, Utilities.GetMultiples(Value2, lcm \ Math.Abs(Value2)))
        Solution = Utilities.NumberToCurrentCultureFormat(lcm)
    End Sub

End Class
End Namespace
