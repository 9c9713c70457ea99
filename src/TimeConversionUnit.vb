''' <summary>
''' Holds one Name value that is written to and read from XML through the shared XmlUtilities
''' helpers, and can be shallow-copied.
''' </summary>
Public Class TimeConversionUnit
    Implements ZallaLor.MathResourceStudio6.IWriteRead
    Implements System.ICloneable

#Region "Variables"
    Private _name As String = String.Empty
#End Region
#Region "Properties"

    <System.ComponentModel.Browsable(True)> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

#End Region
#Region "Methods"
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml

        ' A Nothing iterator is skipped, so the name keeps its current value.
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me)
        End If


    End Sub
    Public Function WriteXml(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml

        If myWriter IsNot Nothing Then
            ' The writer returned by the helper replaces the argument, and a Nothing writer is
            ' returned unchanged.
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "TimeConversionUnit")
        End If


        Return myWriter

    End Function
#End Region
#Region "ICloneable"

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is enough because the only field is an immutable String.
        Return Me.MemberwiseClone
    End Function
#End Region
End Class
