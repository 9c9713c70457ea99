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

    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim ex As New AdvancedMultiplicationMultipliersExercise(NumberSet.Groups(i))
            ex.CalculateSolution()
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim ex As AdvancedMultiplicationMultipliersExercise = TryCast(item, AdvancedMultiplicationMultipliersExercise)
            If ex IsNot Nothing AndAlso ex.Edit() Then
                Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.NumberGroup.Solution.FormattedValue)
                Return True
            End If
        End If
        Return False
    End Function

#End Region

End Class
