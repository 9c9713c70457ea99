Namespace Algebra

    ''' <summary>
    ''' One kind of number problem offered in the problem selector: its text (Value) and whether it
    ''' is used (Active).
    ''' </summary>
    Public Class NumberProblem
        Implements ICloneable

        Public Property Active As Boolean = True
        Public Property Value As String = String.Empty

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' One number problem as shown: its text and its solution.
    ''' </summary>
    Public Class NumberProblemsValueSet
        Implements ICloneable

        Public Property ProblemText As String = String.Empty
        Public Property ProblemSolution As String = String.Empty

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

End Namespace
