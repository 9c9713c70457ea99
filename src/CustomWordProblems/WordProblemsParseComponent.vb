Namespace CustomWordProblems

''' <summary>
''' One piece of a parsed word problem template (WordProblemTemplate.ParseComponents). The
''' template keeps the list; no file reads its pieces.
''' </summary>
Public Class WordProblemsParseComponent
    Implements ICloneable

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function

End Class

End Namespace
