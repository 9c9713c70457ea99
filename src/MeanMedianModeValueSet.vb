''' <summary>
''' Turns a list of decimal values and a list of requested operations into labelled result rows
''' (mean, median, mode, range), and saves those rows to XML or reads them back. LoadValues replaces
''' the values, switches on the requested Show flags and builds Elements from a sorted list of the
''' values. Rows always appear in the order mean, median, mode, range, whatever order the operations
''' were given in. Mean, median and range are formatted as numbers in the current culture. The mode
''' is returned as text that can list several tied values. ReadXml restores Values and Elements
''' directly from saved rows and does not recompute them.
''' </summary>
Public Class MeanMedianModeValueSet
    Implements ICloneable

#Region "Fields"
    ''' <summary>
    ''' The raw values in the order they were loaded; IsEqual compares against this order.
    ''' </summary>
    Private _values As New MyCollections.TCollection(Of Decimal)
    ''' <summary>
    ''' The computed result rows, each holding a label and its value already formatted as text.
    ''' </summary>
    Private _elements As New MyCollections.TCollection(Of MeanMedianModeElement)
    Private _showMean As Boolean
    Private _showMedian As Boolean
    Private _showMode As Boolean
    Private _showRange As Boolean
#End Region

#Region "Constructor"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the TCollection of decimals.
    ''' </summary>
    ''' <returns>The TCollection.</returns>
    Public ReadOnly Property Values() As MyCollections.TCollection(Of Decimal)
        Get
            Return _values
        End Get
    End Property
    ''' <summary>
    ''' Gets the TCollection of rows.
    ''' </summary>
    Public ReadOnly Property Elements() As MyCollections.TCollection(Of MeanMedianModeElement)
        Get
            Return _elements
        End Get
    End Property
    Public Property ShowMean() As Boolean
        Get
            Return _showMean
        End Get
        Set(ByVal value As Boolean)
            _showMean = value
        End Set
    End Property
    Public Property ShowMedian() As Boolean
        Get
            Return _showMedian
        End Get
        Set(ByVal value As Boolean)
            _showMedian = value
        End Set
    End Property
    Public Property ShowMode() As Boolean
        Get
            Return _showMode
        End Get
        Set(ByVal value As Boolean)
            _showMode = value
        End Set
    End Property
    Public Property ShowRange() As Boolean
        Get
            Return _showRange
        End Get
        Set(ByVal value As Boolean)
            _showRange = value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub LoadValues(ByVal myValues As MyCollections.TCollection(Of Decimal), ByVal operations As ArrayList)
        ' The Show flags are not cleared here, so a flag set by an earlier call stays on.
        Values.Clear()
        Elements.Clear()
        For i As Integer = 0 To myValues.Count - 1
            Dim myDecimal As Decimal = myValues.Item(i)
            Values.Add(myDecimal)
        Next
        For i As Integer = 0 To operations.Count - 1
            ' Operation codes map 1 to mean, 2 to median, 3 to mode and 4 to range; any other
            ' number is ignored.
            Select Case CType(operations.Item(i), Integer)
                Case 1
                    ShowMean = True
                Case 2
                    ShowMedian = True
                Case 3
                    ShowMode = True
                Case 4
                    ShowRange = True
            End Select
        Next
        CreateElements()
    End Sub
    Private Sub CreateElements()
        Dim element As MeanMedianModeElement = Nothing
        ' Median, mode and range all depend on this ordered list: the extremes sit at its two
        ' ends, and equal values sit next to each other.
        Dim orderedValues As MyCollections.TCollection(Of Decimal) = MyMath.Utilities.GetOrderedNumbers(Values, True)
        If ShowMean Then
            element = New MeanMedianModeElement
            element.Value = MyMath.Utilities.NumberToCurrentCultureFormat(FindTheMean(orderedValues))
            element.Label = "Mean ="
            Elements.Add(element)
        End If
        If ShowMedian Then
            element = New MeanMedianModeElement
            element.Value = MyMath.Utilities.NumberToCurrentCultureFormat(FindTheMedian(orderedValues))
            element.Label = "Median ="
            Elements.Add(element)
        End If
        If ShowMode Then
            element = New MeanMedianModeElement
            element.Value = FindTheMode(orderedValues)
            element.Label = "Mode ="
            Elements.Add(element)
        End If
        If ShowRange Then
            element = New MeanMedianModeElement
            element.Value = MyMath.Utilities.NumberToCurrentCultureFormat(FindTheRange(orderedValues))
            element.Label = "Range ="
            Elements.Add(element)
        End If
    End Sub
    Private Function FindTheMean(ByVal values As MyCollections.TCollection(Of Decimal)) As Decimal
        Dim sum As Decimal
        For r As Integer = 0 To values.Count - 1
            sum += values.Item(r)
        Next
        ' Rounded to three decimal places, so the values 1, 2 and 4 give 7 / 3 = 2.333.
        Return Decimal.Round(sum / (values.Count), 3)
    End Function
    Private Function FindTheMedian(ByVal values As MyCollections.TCollection(Of Decimal)) As Decimal
        Dim median As Decimal
        Dim i As Integer
        If MyMath.Utilities.IsEven(values.Count) Then
            i = (values.Count \ 2) - 1
            ' For an even count the median averages the two middle entries: with 1, 3, 5, 9, i =
            ' 1, so the result is (3 + 5) / 2 = 4.
            median = (values(i) + values(i + 1)) / 2
        Else
            i = values.Count \ 2
            ' For an odd count the middle entry is used directly: with five values, i = 5 \ 2 = 2.
            median = values(i)
        End If
        Return median
    End Function
    Private Function FindTheRange(ByVal values As MyCollections.TCollection(Of Decimal)) As Decimal
        ' The last entry minus the first: with 1, 3, 5, 9 the range is 9 - 1 = 8.
        Return values(values.Count - 1) - values(0)
    End Function
    Private Function FindTheMode(ByVal values As MyCollections.TCollection(Of Decimal)) As String
        Dim modeText As String = String.Empty
        Dim mode As ModeValue = Nothing
        Dim modes As New MyCollections.TCollection(Of ModeValue)
        Dim currentValue As Decimal = Nothing
        Dim currentOccurrence As Integer = Nothing
        Dim modeValueHighCount As Decimal = Nothing
        Dim orderedMode As ModeValue = Nothing
        Dim highestOccurrence As Decimal = Nothing
        'count the occurrences of each value
        For i As Integer = 0 To values.Count - 1
            ' Because the list is sorted, a new entry starts only when the value changes; each
            ' repeat of that value adds one to the entry's Occurrences.
            If i = 0 OrElse values(i) <> currentValue Then
                currentValue = values(i)
                mode = New ModeValue
                mode.Value = currentValue
                modes.Add(mode)
            Else
                mode.Occurrences += 1
            End If
        Next
        'remove the singles
        For i As Integer = modes.Count - 1 To 0 Step -1
            If modes(i).Occurrences = 0 Then
                ' An entry whose Occurrences stayed 0 never repeated, so it cannot be a mode.
                modes.RemoveAt(i)
            End If
        Next
        'sort the values according to highest occurrence
        Dim count As Integer = modes.Count
        orderedMode = Nothing
        Dim orderedModes As New MyCollections.TCollection(Of ModeValue)
        ' A selection sort: each pass finds the first entry with the strictly highest count,
        ' copies it into orderedModes and removes it from modes, so the counts come out highest
        ' first and ties keep their ascending value order.
        For x As Integer = 0 To (count - 1)
            currentOccurrence = Nothing
            For y As Integer = 0 To modes.Count - 1
                If modes(y).Occurrences > currentOccurrence Then
                    currentOccurrence = modes(y).Occurrences
                    modeValueHighCount = modes(y).Value
                End If
            Next
            'should have the highest value for that occurrence count at this point
            'because this only happens once, I will modify the approach and add the mode into orderedmodes here
            If currentOccurrence > 0 Then
                orderedMode = New ModeValue
                orderedMode.Occurrences = currentOccurrence
                orderedMode.Value = modeValueHighCount
                orderedModes.Add(orderedMode)
            End If
            'I now need to remove this highest occurrence from the modes so that can get the second highest occurrence
            For i As Integer = modes.Count - 1 To 0 Step -1
                'if element value is the same as current value, remove it
                If modes(i).Value = modeValueHighCount Then
                    modes.RemoveAt(i)
                    Exit For
                End If
            Next
        Next
        Dim orderedModeValues As New MyCollections.TCollection(Of Decimal)
        For i As Integer = 0 To orderedModes.Count - 1
            ' Only entries tied with the top count are kept: 2, 3, 3, 5, 5, 5 gives counts 3→1 and
            ' 5→2, so only "5" is kept; 1, 1, 2, 2 gives "1, 2".
            If Not orderedModes(i).Occurrences < highestOccurrence Then
                highestOccurrence = orderedModes(i).Occurrences
                modeText = modeText & MyMath.Utilities.NumberToCurrentCultureFormat(orderedModes(i).Value) & ", "
            End If
        Next
        If modeText = String.Empty Then
            modeText = "none"
        Else
            ' Strips the trailing ", " left by the last appended value.
            modeText = modeText.Substring(0, modeText.Length - 2)
        End If
        Return modeText.Trim
    End Function
    Public Function IsEqual(ByVal target As MyCollections.TCollection(Of Decimal)) As Boolean
        'eg 1-3-3, so this isn't equal
        If target.Count <> Values.Count Then Return False
        For i As Integer = 0 To target.Count - 1
            ' Values are compared position by position, so the same numbers in a different order
            ' are not equal.
            If Values.Item(i) <> target.Item(i) Then Return False
        Next
        Return True
    End Function
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteStartElement("values")
            For i As Integer = 0 To Values.Count - 1
                ' Values are written in the invariant culture so a file reads back the same under
                ' any locale.
                writer.WriteElementString("value", Values(i).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            writer.WriteEndElement()
            writer.WriteStartElement("elements")
            For i As Integer = 0 To Elements.Count - 1
                writer.WriteStartElement("element")
                writer.WriteAttributeString("label", Elements(i).Label)
                ' Element values are written as their stored text, with no reformatting.
                writer.WriteAttributeString("value", Elements(i).Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            Dim valuesIterator As Xml.XPath.XPathNodeIterator
            Dim elementsIterator As Xml.XPath.XPathNodeIterator
            Dim value As Decimal
            Dim element As MeanMedianModeElement
            'cellvalues
            iterator.MoveNext()
            valuesIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            While valuesIterator.MoveNext
                'value
                valuesIterator.Current.MoveToFirstAttribute()
                value = MyMath.Utilities.DecimalStringToInvariantDecimal(valuesIterator.Current.Value)
                ' Values are added to the existing collection, which is not cleared first.
                Values.Add(value)
            End While
            'elements
            iterator.MoveNext()
            elementsIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            While elementsIterator.MoveNext
                elementsIterator.Current.MoveToFirstAttribute()
                element = New MeanMedianModeElement
                'label
                element.Label = elementsIterator.Current.Value
                ' The label attribute must come before the value attribute, as WriteXml writes
                ' them.
                elementsIterator.Current.MoveToNextAttribute()
                element.Value = elementsIterator.Current.Value
                Elements.Add(element)
                ' Moves the navigator back from the attribute to the element before the next
                ' MoveNext.
                elementsIterator.Current.MoveToParent()
            End While
        End If
    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The copy shares the same Values and Elements collections as this instance.
        Return MemberwiseClone()
    End Function
#End Region

End Class
