' An epigraph design element holding an Active flag and a Text. It can be saved to and loaded from
' XML through shared property helpers, and copied with Clone.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace DesignElements
Public Class Epigraph
    Implements ICloneable
    Implements IWriteRead

    ''' <summary>
    ''' New epigraphs start active with empty text rather than Nothing.
    ''' </summary>
    Sub New()
        Me.Active = True
        Me.Text = String.Empty
    End Sub

#Region "Properties"
    Private _active As Boolean
    <System.ComponentModel.Browsable(True)> _
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value

        End Set
    End Property

    Private _text As String
    <System.ComponentModel.Browsable(True)> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value

        End Set
    End Property

#End Region

    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then XmlUtilities.ReadProperties(myIterator, Me)
    End Sub

    ''' <summary>
    ''' Skips writing when the writer is Nothing and returns the writer, as given or as the helper
    ''' returns it, so callers can keep writing on it.
    ''' </summary>
    Public Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        If myWriter IsNot Nothing Then
            myWriter.WriteStartElement("Epigraph", "http://www.zallalor.com")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "Properties")
            myWriter.WriteEndElement()

        End If
        Return myWriter
    End Function

    'make a copy of the epigraph
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone gives a shallow copy; the fields are a Boolean and an immutable String,
        ' so changing the copy leaves the original as it was.
        Return MemberwiseClone()
    End Function

End Class
End Namespace
