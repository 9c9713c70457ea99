Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' A metric unit: its name, abbreviation, level (its power of ten above the category's smallest
''' unit), whether it is selected, and a value when it stands in a value set.
''' </summary>
Public Class MetricMeasuresUnit

#Region "Properties"

    Private _name As String = String.Empty
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _abbreviation As String = String.Empty
    Public Property Abbreviation() As String
        Get
            Return _abbreviation
        End Get
        Set(ByVal value As String)
            _abbreviation = value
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

    Private _level As Integer
    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    ''' <summary>
    ''' Only meaningful when the unit stands in a value set, yet it is always written and read along
    ''' with the other attributes.
    ''' </summary>
    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

#End Region

#Region "Xml"

    ''' <summary>
    ''' A null writer writes nothing and is returned as Nothing. Checked is written as "True" or
    ''' "False" through CStr, which CBool reads back. Level and value use the invariant culture.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("measuresUnit")
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("abbreviation", Abbreviation)
            writer.WriteAttributeString("checked", CStr(Checked))
            writer.WriteAttributeString("level", Level.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value", Value.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads every attribute of the unit's element (the iterator's current node).
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        ReadAttributes(iterator, False)
    End Sub

    ''' <summary>
    ''' Reads only whether the unit is selected: the unit itself comes from the activity's list.
    ''' </summary>
    Public Sub ReadMeasuresXml(ByVal iterator As XPathNodeIterator)
        ReadAttributes(iterator, True)
    End Sub

    ''' <summary>
    ''' Walks the attributes in document order and matches each by name, so their order in the file
    ''' does not matter and unknown attributes are skipped. With checkedOnly set, only "checked" is
    ''' taken, and the name, abbreviation, level and value already set are kept.
    ''' </summary>
    Private Sub ReadAttributes(ByVal iterator As XPathNodeIterator, ByVal checkedOnly As Boolean)
        ' A null iterator or an element without attributes leaves every property unchanged. The
        ' navigator has not moved in that case, so no MoveToParent is needed.
        If iterator Is Nothing OrElse Not iterator.Current.MoveToFirstAttribute() Then Return
        Do
            Select Case iterator.Current.Name
                Case "checked"
                    Checked = CBool(iterator.Current.Value)
                Case "name"
                    If Not checkedOnly Then Name = iterator.Current.Value
                Case "abbreviation"
                    If Not checkedOnly Then Abbreviation = iterator.Current.Value
                Case "level"
                    If Not checkedOnly Then Level = CInt(iterator.Current.Value)
                Case "value"
                    If Not checkedOnly Then Value = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            End Select
        Loop While iterator.Current.MoveToNextAttribute()
        ' Brings the navigator back from the last attribute to the element, so the caller's
        ' iterator is still on the unit's element.
        iterator.Current.MoveToParent()
    End Sub

#End Region

End Class
