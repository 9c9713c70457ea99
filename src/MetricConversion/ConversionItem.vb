' Holds one metric unit name and one US unit name, and writes or reads them as a single
' conversionItem element that carries the two names as attributes.
Imports System.Xml
Imports System.Xml.XPath
Namespace MetricConversion

Public Class ConversionItem
    Private _unitMetric As String = String.Empty
    Private _unitUS As String = String.Empty

    Public Property UnitMetric() As String
        Get
            Return _unitMetric
        End Get
        Set(ByVal value As String)
            _unitMetric = value
        End Set
    End Property

    Public Property UnitUS() As String
        Get
            Return _unitUS
        End Get
        Set(ByVal value As String)
            _unitUS = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("conversionItem")

            writer.WriteAttributeString("unitMetric", UnitMetric)
            writer.WriteAttributeString("unitUS", UnitUS)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name. The first becomes UnitMetric and the second
    ''' UnitUS, which matches the order WriteXml writes them. The last two moves bring the navigator
    ''' back to the element, so the caller's iterator is left where it started.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            UnitMetric = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            UnitUS = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            iterator.Current.MoveToParent()
        End If
    End Sub

End Class
End Namespace
