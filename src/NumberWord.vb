''' <summary>
''' The word for one number in the active number words; its position in NumberWords.Numbers is the
''' number it stands for.
''' </summary>
Public Class NumberWord
    Implements IWriteRead, ICloneable

    Private _word As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Word As String
        Get
            Return _word
        End Get
        Set(value As String)
            _word = value
        End Set
    End Property

    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me)
        End If
    End Sub

    Public Function WriteXml(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
        If myWriter IsNot Nothing Then
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "NumberWord")
        End If
        Return myWriter
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
