Namespace WordProblems

''' <summary>
''' A thing counted in a word problem ("apple", "apples"), put in for an object tag. Only active
''' objects are used. Saved as an object element with the attributes active, singular and plural.
''' </summary>
Public Class ProblemObject
    Implements ICloneable

    Public Property Singular As String = String.Empty
    Public Property Plural As String = String.Empty
    Public Property Active As Boolean = True

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("object")
            writer.WriteAttributeString("active", CStr(Me.Active))
            writer.WriteAttributeString("singular", Me.Singular)
            writer.WriteAttributeString("plural", Me.Plural)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the attributes of the current element; the iterator is left on the last attribute.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator Is Nothing OrElse Not myIterator.Current.MoveToFirstAttribute() Then Exit Sub
        Do
            Select Case myIterator.Current.Name.ToLowerInvariant()
                Case "active"
                    Me.Active = CBool(myIterator.Current.Value)
                Case "singular"
                    Me.Singular = myIterator.Current.Value
                Case "plural"
                    Me.Plural = myIterator.Current.Value
            End Select
        Loop While myIterator.Current.MoveToNextAttribute()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function

End Class

End Namespace
