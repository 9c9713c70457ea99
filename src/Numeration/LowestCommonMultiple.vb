Namespace Numeration
''' <summary>
''' Worksheet of Lowest Common Multiple exercises: pairs of numbers drawn from one range. ValueSets(i) backs Items(i).
''' </summary>
Public Class LowestCommonMultiple
    Inherits NumberPairExerciseSet(Of LowestCommonMultipleValueSet, LowestCommonMultipleExercise)

    Public Sub New()
        MyBase.New("Numeration.LowestCommonMultiple", "Lowest Common Multiple", "Find the lowest common multiple of each pair of numbers.", 20)
    End Sub

End Class
End Namespace
