''' <summary>
''' Advanced division whose dividends are cut down to whole multiples of their divisors, so no
''' answer has a remainder. The numbers and options are those of Advanced Division.
''' </summary>
Public Class AdvancedDivisionNoRemainders
    Inherits AdvancedDivision

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ElementName = "AdvancedDivisionNoRemainders"
        Name = "Advanced Division - No Remainders"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim ex As New AdvancedDivisionNoRemaindersExercise(NumberSet.Groups(i))
            ex.CalculateSolution()
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim ad As AdvancedDivisionNoRemaindersExercise = TryCast(item, AdvancedDivisionNoRemaindersExercise)
            If ad IsNot Nothing AndAlso ad.Edit() Then
                Me.AnswerBank.ChangeAnswerBank(ad.ExerciseIndex, ad.NumberGroup.Solution.FormattedValue)
                Return True
            End If
        End If
        Return False
    End Function

#End Region

End Class
