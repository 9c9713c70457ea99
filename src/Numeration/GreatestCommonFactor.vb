Namespace Numeration
''' <summary>
''' Worksheet of Greatest Common Factor exercises: pairs of numbers drawn from one range. ValueSets(i) backs Items(i).
''' </summary>
Public Class GreatestCommonFactor
    Inherits NumberPairExerciseSet(Of GreatestCommonFactorValueSet, GreatestCommonFactorExercise)

    Public Sub New()
        MyBase.New("Numeration.GreatestCommonFactor", "Greatest Common Factor", "Find the greatest common factor of each pair of numbers.", 99)
    End Sub

End Class
End Namespace
