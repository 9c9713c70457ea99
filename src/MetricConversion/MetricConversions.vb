Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

Namespace MetricConversion

''' <summary>
''' Worksheet of conversions between metric and US customary units: each exercise
''' gives a value in one unit and the student writes it in the paired unit. ConversionItems are
''' the unit pairs the exercises draw from; ValueSets(i) backs Items(i).
''' </summary>
Public Class MetricConversions
    Inherits ValueSetExerciseSet(Of MetricConversionValueSet, MetricConversionExercise)

#Region " Class Variables "

    ''' <summary>
    ''' The unit pairs that exercises are drawn from. The constructor fills it with nine defaults,
    ''' and ReadOwnOptions replaces them when a saved set carries its own.
    ''' </summary>
    Private _conversionItems As New TCollection(Of ConversionItem)

#End Region

#Region " Properties "

    ''' <summary>
    ''' Read-only, so the collection object itself is never swapped out; pairs are added or removed
    ''' through it.
    ''' </summary>
    Public ReadOnly Property ConversionItems() As TCollection(Of ConversionItem)
        Get
            Return _conversionItems
        End Get
    End Property

    ''' <summary>
    ''' Applies to every exercise: GenerateNewData copies it into each value set it makes.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Metric to US", "US to Metric")>
    Public Property ConversionDirection As ConversionDirectionEnumeration = ConversionDirectionEnumeration.MetricToUs

    ''' <summary>
    ''' The validator keeps each end within 1 to 9,999 in the grid. A low end above the high end is
    ''' handled in GenerateNewData, not here.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeHigh As Integer = 100

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeLow As Integer = 1

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator

        ' Radio buttons with one row per displayed choice: HeightMultiplier takes the number of
        ' PropertyValueDisplayedAs labels, two here.
        current = propGrid.AppendProperty(parent, 3, "Conversion", Me, "ConversionDirection", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New PropertyRadioButtonLook
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues.Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets whether metric values are converted to US units or US values to metric units."

        ' RangeHigh and RangeLow share one high/low entry under the label Value.
        AppendHighLow(propGrid, parent, "Value", "RangeHigh", "RangeLow", "value range", "1 to 9,999")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "MetricConversion.MetricConversions"
        Name = "Metric Conversion"
        Instructions.Text = "Convert each measure."
        HasAnswerBank = True
        KeepsOrder = True
        NumberOfExercises = 10
        ' Each pair lists the metric unit first and the US unit second. "mL" and "L" still match
        ' in GetUnitSize because it lowercases names.
        For Each pair As String() In {New String() {"cm", "in"}, New String() {"m", "ft"}, New String() {"m", "yd"}, New String() {"km", "mi"},
                                      New String() {"g", "oz"}, New String() {"kg", "lb"}, New String() {"mL", "fl oz"}, New String() {"L", "qt"}, New String() {"L", "gal"}}
            _conversionItems.Add(New ConversionItem With {.UnitMetric = pair(0), .UnitUS = pair(1)})
        Next
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each exercise takes a unit pair at random and a whole value from the range.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' A RangeLow above RangeHigh is brought down to it, so a low of 50 with a high of 20 draws
        ' only 20.
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)
        ' Cleared before the empty check, so an empty pair list leaves no exercises rather than
        ' the previous ones.
        ValueSets.Clear()
        If ConversionItems.Count = 0 Then Exit Sub
        For i As Integer = 0 To NumberOfExercises - 1
            ' Pairs are drawn with repetition, so one pair can back several exercises.
            Dim item As ConversionItem = ConversionItems(MyRandom.Next(ConversionItems.Count))
            Dim valueSet As New MetricConversionValueSet
            valueSet.UnitMetric = item.UnitMetric
            valueSet.UnitUS = item.UnitUS
            valueSet.ConversionDirection = ConversionDirection
            ' The + 1 lets RangeHigh itself be drawn when Next excludes its upper bound, as
            ' Random.Next does. With 1 and 100 the values run from 1 to 100.
            valueSet.ValueConvert = MyRandom.Next(low, RangeHigh + 1)
            valueSet.CalculateSolution()
            ValueSets.Add(valueSet)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal valueSet As MetricConversionValueSet) As MetricConversionExercise
        Return New MetricConversionExercise(valueSet)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As MetricConversionExercise)
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

#End Region

#Region " Xml "

    ''' <summary>The unit pairs follow the General properties.</summary>
    Protected Overrides Function WriteOwnOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer = MyBase.WriteOwnOptions(writer)
        ' The pairs sit in their own element, after the base class's options, in the namespace
        ' that ReadOwnOptions searches.
        writer.WriteStartElement("ConversionItems", "http://www.zallalor.com")
        For Each item As ConversionItem In ConversionItems
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ConversionItems
        Return writer
    End Function

    Protected Overrides Sub ReadOwnOptions(ByVal iterator As XPathNodeIterator)
        MyBase.ReadOwnOptions(iterator)
        ' With matchSelf True, the current node itself can match. Without a ConversionItems
        ' element the constructor's pairs stay; an empty element clears them, and GenerateNewData
        ' then makes no exercises.
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ConversionItems", "http://www.zallalor.com", True)
        If iter.MoveNext() Then
            ConversionItems.Clear()
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            Do While iter.MoveNext
                Dim item As New ConversionItem
                ' Each item reads from a clone of the iterator, so whatever its ReadXml moves
                ' leaves the loop's own position alone.
                item.ReadXml(iter.Clone())
                ConversionItems.Add(item)
            Loop
        End If
    End Sub

#End Region

End Class

End Namespace
