Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Numeration
''' <summary>
''' Two numbers, the multiples of each up to their lowest common multiple, and that multiple.
''' </summary>
Public Class LowestCommonMultipleValueSet
    Implements ICloneable

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Multiples1 As String = String.Empty
    Public Property Multiples2 As String = String.Empty
    Public Property Solution As String = String.Empty

    Public Sub CalculateSolution()
        Dim a As Integer = Math.Abs(Value1), b As Integer = Math.Abs(Value2)
        Do While b <> 0
            Dim r As Integer = a Mod b
            a = b
            b = r
        Loop
        ' a is now the greatest common factor; with a zero value there is no common multiple.
        Dim lcm As Integer = If(a = 0, 0, (Math.Abs(Value1) \ a) * Math.Abs(Value2))
        Multiples1 = If(lcm = 0, String.Empty, Utilities.GetMultiples(Value1, lcm \ Math.Abs(Value1)))
        Multiples2 = If(lcm = 0, String.Empty, Utilities.GetMultiples(Value2, lcm \ Math.Abs(Value2)))
        Solution = Utilities.NumberToCurrentCultureFormat(lcm)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
