''' <summary>
''' One word-problem sentence for the basic-operation word problems. Text holds the sentence with its
''' placeholders (&lt;min&gt;, &lt;sub&gt;, &lt;dif&gt;, &lt;obj&gt;, names...); only Active templates are used.
''' </summary>
Public Class BasicOpsProblemTemplate
    Implements ICloneable

    Public Property [Text] As String = String.Empty
    Public Property [Active] As Boolean = True

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class
