Namespace Algebra

''' <summary>
''' One number problem form: its text, with [a] for the given number and [b] for the result, and
''' whether worksheets draw from it. The unknown number x makes Multiplier * x + Sign * a = b.
''' </summary>
Public Class NumberProblem
    Implements ICloneable

    Public Property Value As String = String.Empty
    Public Property Active As Boolean
    Public Property Multiplier As Integer = 1
    Public Property Sign As Integer = 1

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class

''' <summary>
''' One number problem on the page: the problem text with its numbers filled in, and the number
''' that solves it.
''' </summary>
Public Class NumberProblemsValueSet
    Implements ICloneable

    Public Property ProblemText As String = String.Empty
    Public Property ProblemSolution As String = String.Empty

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class

End Namespace
