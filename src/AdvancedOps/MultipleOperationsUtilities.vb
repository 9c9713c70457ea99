Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace AdvancedOps
    ''' <summary>
    ''' The patterns file of the multiple-operations set and its built-in patterns. A pattern is
    ''' written with n (a whole number), d (a decimal), e (an exponent on the number before it),
    ''' the operators + - * / and the brackets ( ) [ ].
    ''' </summary>
    Module MultipleOperationsUtilities

        ''' <summary>The path when it names an existing file, String.Empty otherwise.</summary>
        Public Function VerifyFilePath(ByVal filePath As String) As String
            Return FileUtilities.VerifyFilePath(filePath)
        End Function

        ''' <summary>The parsed file, or Nothing when it can't be opened or read.</summary>
        Public Function GetXmlDocument(ByVal filePath As String) As Xml.XmlDocument
            Return Algebra.EquationsIUtilities.GetXmlDocument(filePath)
        End Function

        ''' <summary>
        ''' The built-in patterns in a fixed order; the first four, of two operations each, are
        ''' active.
        ''' </summary>
        Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
            Dim defaultPatterns As New TCollection(Of PatternItem)
            Dim activeValues As String() = {"n + n * n", "n * n - n", "(n + n) * n", "n * (n - n)"}
            Dim otherValues As String() = {"n / n + n", "n - n / n", "(n + n) * (n - n)", "[n * (n + n)] - n", "ne + n", "n * ne", "d + d * n", "(d - n) * d"}
            For Each value As String In activeValues
                defaultPatterns.Add(New PatternItem With {.Value = value, .Active = True})
            Next
            For Each value As String In otherValues
                defaultPatterns.Add(New PatternItem With {.Value = value})
            Next
            Return defaultPatterns
        End Function

    End Module
End Namespace
