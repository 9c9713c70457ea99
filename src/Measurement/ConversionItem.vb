' Holds one pairing of a metric unit name with a US unit name and round-trips it through XML as a
' conversionItem element carrying unitMetric and unitUS attributes. WriteXml emits that element,
' and ReadXml restores both properties from the element the iterator is positioned on.
Imports ZallaLor.MathResourceStudio6.Properties
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace Measurement
Public Class ConversionItem
#Region " Member Variables "
    Private _unitMetric As String = String.Empty
    Private _unitUS As String = String.Empty
#End Region

#Region " Constructors "
#End Region

#Region " Public Properties "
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
#End Region

#Region " Friend Properties "
#End Region

#Region " Private Properties "
#End Region

#Region " Protected Properties "
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' A Nothing writer is passed straight back without writing anything, so callers can chain the
    ''' returned writer either way.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("conversionItem")
            writer.WriteAttributeString("unitMetric", UnitMetric)
            writer.WriteAttributeString("unitUS", UnitUS)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are read by position, not by name: the first becomes UnitMetric and the
            ' second UnitUS, matching the order WriteXml writes them; MoveToParent then returns
            ' the navigator to the element.
            iterator.Current.MoveToFirstAttribute()
            UnitMetric = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            UnitUS = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            iterator.Current.MoveToParent()
        End If
    End Sub
#End Region
#Region " Friend Methods "
#End Region
#Region " Private Methods "
#End Region
#Region " Protected Methods "
#End Region
End Class
End Namespace
