''' <summary>
''' Advanced multiplication by powers of ten: each multiplier becomes the power of ten of its
''' highest place (289 becomes 100). The numbers and options are those of Advanced Multiplication,
''' with multipliers from 10 to 9,999 spread evenly over their digit counts at the start;
''' the exercise saves the multiplier's modified value, so an opened sheet keeps its powers.
''' </summary>
Public Class AdvancedMultiplicationPowers
    Inherits AdvancedMultiplication

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ElementName = "AdvancedMultiplicationPowers"
        Name = "Advanced Multiplication - Powers"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        Multiplier.RangeHigh = 9999
        Multiplier.Distribution = Enumerations.DistributionEnumeration.Balanced
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' After the base rounding, each multiplier is set to 10 raised to its number of digits less
    ''' one, keeping its sign: 7 gives 1, 45 gives 10, -289 gives -100. A power of ten stays itself.
    ''' </summary>
    Public Overrides Sub SetRounding()
        MyBase.SetRounding()
        For Each numberGroup As MyMath.NumberGroup In NumberSet.Groups
            Dim multiplier As MyMath.Number = numberGroup.Numbers(1)
            Dim power As Long = 1
            Dim value As Long = Math.Abs(CLng(multiplier.ModifiedValue))
            While value >= 10
                value \= 10
                power *= 10
            End While
            multiplier.ModifiedValue = If(multiplier.ModifiedValue < 0, -power, power)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal numberGroup As MyMath.NumberGroup) As AdvancedOperationsExercise
        Return New AdvancedMultiplicationPowersExercise(numberGroup)
    End Function

#End Region

End Class
