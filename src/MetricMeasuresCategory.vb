' Represents one metric measures category: a named group of MetricMeasuresUnit entries that can be
' checked and expanded. It is written as a measuresCategory element, with each unit writing its
' own child element in collection order. Reading walks the child elements in step with the units
' already in Units, so Units must already hold them in the same order before ReadXml or
' ReadMeasuresXml is called. Reading never adds units.
Imports System
Imports System.Xml
Imports System.Xml.XPath

Public Class MetricMeasuresCategory

    Public Sub New()

    End Sub

    Private _units As New MyCollections.TCollection(Of MetricMeasuresUnit)
    Public ReadOnly Property Units() As MyCollections.TCollection(Of MetricMeasuresUnit)
        Get
            Return _units
        End Get
    End Property

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            _isExpanded = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        writer.WriteStartElement("measuresCategory", "http://www.zallalor.com")
        writer.WriteAttributeString("name", Name)
        ' CStr writes the flags as "True" or "False", and CBool on the reading side turns them
        ' back into Booleans.
        writer.WriteAttributeString("checked", CStr(Checked))
        writer.WriteAttributeString("isExpanded", CStr(IsExpanded))

        For Each _unit As MetricMeasuresUnit In Units
            ' The writer returned by each unit's WriteXml is the one used for the next unit and
            ' for the closing element.
            writer = _unit.WriteXml(writer)
        Next

        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If (iterator IsNot Nothing) Then
            ' Attributes are taken by position in the order WriteXml writes them: name, checked,
            ' isExpanded. A stored name of "Volume" loads as "Capacity"; any other name is kept as
            ' it is.
            iterator.Current.MoveToFirstAttribute()
            If iterator.Current.Value = "Volume" Then
                Name = "Capacity"
            Else
                Name = iterator.Current.Value
            End If
            iterator.Current.MoveToNextAttribute()
            Checked = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            IsExpanded = CBool(iterator.Current.Value)
            ' Moves off the attributes and back to the element so that its child elements can be
            ' selected.
            iterator.Current.MoveToParent()

            Dim _iterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If _iterator.Count > 0 Then
                For Each unit As MetricMeasuresUnit In Units
                    ' Children are matched to units by position. The first unit reads the first
                    ' child element, the second unit reads the second, and so on.
                    _iterator.MoveNext()
                    unit.ReadXml(_iterator)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the attributes the same way as ReadXml; the only difference is that each unit is
    ''' read with its ReadMeasuresXml.
    ''' </summary>
    Public Sub ReadMeasuresXml(ByVal iterator As XPathNodeIterator)
        If (iterator IsNot Nothing) Then
            iterator.Current.MoveToFirstAttribute()
            If iterator.Current.Value = "Volume" Then
                Name = "Capacity"
            Else
                Name = iterator.Current.Value
            End If
            iterator.Current.MoveToNextAttribute()
            Checked = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            IsExpanded = CBool(iterator.Current.Value)
            iterator.Current.MoveToParent()

            Dim _iterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If _iterator.Count > 0 Then
                For Each unit As MetricMeasuresUnit In Units
                    _iterator.MoveNext()
                    unit.ReadMeasuresXml(_iterator)
                Next
            End If
        End If
    End Sub

End Class
