''' <summary>
''' Advanced multiplication whose multipliers are rounded down to their highest place (289 becomes
''' 200), so each exercise multiplies by a multiple of ten, a hundred and so on. The numbers and
''' options are those of Advanced Multiplication, with the multiplier's Round set at the start.
''' </summary>
Public Class AdvancedMultiplicationMultipliers
    Inherits AdvancedMultiplication

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ElementName = "AdvancedMultiplicationMultipliers"
        Name = "Advanced Multiplication - Multipliers"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        Multiplier.Round = True
    End Sub

#End Region

#Region "Methods"

    Protected Overrides Function CreateExercise(ByVal numberGroup As MyMath.NumberGroup) As AdvancedOperationsExercise
        Return New AdvancedMultiplicationMultipliersExercise(numberGroup)
    End Function

#End Region

End Class
