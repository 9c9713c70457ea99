Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Numeration
''' <summary>
''' Two numbers, the factor list of each and their greatest common factor.
''' </summary>
Public Class GreatestCommonFactorValueSet
    Implements ICloneable

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Factors1 As String = String.Empty
    Public Property Factors2 As String = String.Empty
    Public Property Solution As String = String.Empty

    Public Sub CalculateSolution()
        Factors1 = Utilities.GetFactors(Value1, True)
        Factors2 = Utilities.GetFactors(Value2, True)
        Dim a As Integer = Math.Abs(Value1), b As Integer = Math.Abs(Value2)
        Do While b <> 0
            Dim r As Integer = a Mod b
            a = b
            b = r
        Loop
        Solution = Utilities.NumberToCurrentCultureFormat(a)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
