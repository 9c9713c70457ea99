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

    ''' <summary>
    ''' Advanced Division's loop less its answer rounding: these quotients are whole.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim ex As New AdvancedDivisionNoRemaindersExercise(NumberSet.Groups(i))
            ex.CalculateSolution()
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

#End Region

End Class
