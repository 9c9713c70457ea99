' Models a measures category that holds units, and saves both to XML with an XmlTextWriter and
' loads them back from an XPath iterator. A category writes its own element and attributes, then
' has each unit write a child element; reading walks the attributes in the same fixed order they
' were written, then hands the child elements to the existing units in turn. UnitPair only bundles
' an original unit, a converted unit and a conversion direction.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class MeasuresCategory
    ''' <summary>
    ''' Created once and exposed read-only, so callers fill this collection rather than replace it;
    ''' ReadXml relies on it already holding the units.
    ''' </summary>
    Private _units As New TCollection(Of MeasuresUnit)

    Public ReadOnly Property Units() As TCollection(Of MeasuresUnit)
        Get
            Return _units
        End Get
    End Property

    Public Property Name() As String
    Public Property Checked() As Boolean
    Public Property IsExpanded() As Boolean

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("measuresCategory", "http://www.zallalor.com")
        writer.WriteAttributeString("name", Name)
        ' CStr of a Boolean gives "True" or "False", which CBool in ReadXml turns back into the
        ' value.
        writer.WriteAttributeString("checked", CStr(Checked))
        writer.WriteAttributeString("isExpanded", CStr(IsExpanded))

        For Each unit As MeasuresUnit In Units
            ' Each unit writes onto the same writer and returns it, so its element nests inside
            ' this category until WriteEndElement below.
            writer = unit.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name, so this order must match the write
            ' order in WriteXml: name, checked, isExpanded.
            iterator.Current.MoveToFirstAttribute()
            Name = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Checked = CBool(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            IsExpanded = CBool(iterator.Current.Value)
            ' The navigator is left on an attribute; stepping back to the element is needed before
            ' SelectChildren, which would otherwise find no child elements.
            iterator.Current.MoveToParent()

            Dim it As XPathNodeIterator
            it = iterator.Current.SelectChildren(XPathNodeType.Element)
            If it.Count > 0 Then
                ' No units are created here: each child element overwrites the unit at the same
                ' position in the collection, so the saved units need to line up with the current
                ' ones.
                For Each unit As MeasuresUnit In Units
                    it.MoveNext()
                    unit.ReadXml(it)
                Next
            End If
        End If
    End Sub

End Class

Public Class MeasuresUnit
    Private _name As String = String.Empty
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Category() As String
    Public Property Abbreviation() As String
    Public Property Checked() As Boolean
    Public Property Value() As Decimal

    Private _level As Integer
    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("measuresUnit")
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("category", Category)
            writer.WriteAttributeString("abbreviation", Abbreviation)
            writer.WriteAttributeString("checked", CStr(Checked))
            ' The invariant culture keeps the saved decimal independent of the machine's
            ' separator, for example 2.5 rather than 2,5.
            writer.WriteAttributeString("value", Value.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Read by position in write order: name, category, abbreviation, checked, value;
            ' reordered attributes would land in the wrong properties. Level is neither written
            ' nor read.
            iterator.Current.MoveToFirstAttribute()
            Name = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Category = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Abbreviation = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Checked = CBool(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Value = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            ' Returning to the element leaves the caller's iterator on the unit node.
            iterator.Current.MoveToParent()
        End If
    End Sub
End Class

Public Class UnitPair
    Private _originalUnit As New MeasuresUnit
    Public Property OriginalUnit() As MeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Private _convertedUnit As New MeasuresUnit
    Public Property ConvertedUnit() As MeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

    Private _conversionDirection As USMeasureConversionDirectionEnumeration
    Public Property ConversionDirection() As USMeasureConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal value As USMeasureConversionDirectionEnumeration)
            _conversionDirection = value
        End Set
    End Property

End Class
