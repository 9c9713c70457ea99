Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid

Namespace MetricConversion

''' <summary>
''' Worksheet of conversions between metric and US customary units: each exercise
''' gives a value in one unit and the student writes it in the paired unit. ConversionItems are
''' the unit pairs the exercises draw from; ValueSets(i) backs Items(i).
''' </summary>
Public Class MetricConversions
    Inherits ExerciseSet

#Region " Class Variables "

    Private _valueSets As New TCollection(Of MetricConversionValueSet)
    Private _conversionItems As New TCollection(Of ConversionItem)

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of MetricConversionValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public ReadOnly Property ConversionItems() As TCollection(Of ConversionItem)
        Get
            Return _conversionItems
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Metric to US", "US to Metric")>
    Public Property ConversionDirection As ConversionDirectionEnumeration = ConversionDirectionEnumeration.MetricToUs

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
        Dim visitor As PropertyEnumerator

        current = propGrid.AppendProperty(parent, 3, "Conversion", Me, "ConversionDirection", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New PropertyRadioButtonLook
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues.Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets whether metric values are converted to US units or US values to metric units."

        current = propGrid.AppendSubCategory(parent, 1, "Value")
        visitor = propGrid.AppendProperty(current, 1, "Range High", Me, "RangeHigh", "")
        visitor.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9,999."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        visitor = propGrid.AppendProperty(current, 1, "Range Low", Me, "RangeLow", "")
        visitor.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9,999."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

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
        NumberOfExercises = 10
        For Each pair As String() In {New String() {"cm", "in"}, New String() {"m", "ft"}, New String() {"m", "yd"}, New String() {"km", "mi"},
                                      New String() {"g", "oz"}, New String() {"kg", "lb"}, New String() {"mL", "fl oz"}, New String() {"L", "qt"}, New String() {"L", "gal"}}
            _conversionItems.Add(New ConversionItem With {.UnitMetric = pair(0), .UnitUS = pair(1)})
        Next
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Each exercise takes a unit pair at random and a whole value from the range.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)
        ValueSets.Clear()
        If ConversionItems.Count = 0 Then Exit Sub
        For i As Integer = 0 To NumberOfExercises - 1
            Dim item As ConversionItem = ConversionItems(MyRandom.Next(ConversionItems.Count))
            Dim valueSet As New MetricConversionValueSet
            valueSet.UnitMetric = item.UnitMetric
            valueSet.UnitUS = item.UnitUS
            valueSet.ConversionDirection = ConversionDirection
            valueSet.ValueConvert = MyRandom.Next(low, RangeHigh + 1)
            valueSet.CalculateSolution()
            ValueSets.Add(valueSet)
        Next
    End Sub

    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New MetricConversionExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        For Each exercise As MetricConversionExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As MetricConversionExercise In Items
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

#End Region

#Region " Xml "

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As MetricConversionValueSet In ValueSets
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("unitMetric", valueSet.UnitMetric)
            writer.WriteAttributeString("unitUS", valueSet.UnitUS)
            writer.WriteAttributeString("direction", valueSet.ConversionDirection.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value", valueSet.ValueConvert.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer.WriteStartElement("ConversionItems", "http://www.zallalor.com")
        For Each item As ConversionItem In ConversionItems
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ConversionItems
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Do While iter.MoveNext
            Dim valueSet As New MetricConversionValueSet
            valueSet.UnitMetric = iter.Current.GetAttribute("unitMetric", String.Empty)
            valueSet.UnitUS = iter.Current.GetAttribute("unitUS", String.Empty)
            valueSet.ConversionDirection = Integer.Parse(iter.Current.GetAttribute("direction", String.Empty), Globalization.CultureInfo.InvariantCulture)
            valueSet.ValueConvert = Decimal.Parse(iter.Current.GetAttribute("value", String.Empty), Globalization.CultureInfo.InvariantCulture)
            valueSet.CalculateSolution()
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ConversionItems", "http://www.zallalor.com", True)
        If iter.MoveNext() Then
            ConversionItems.Clear()
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            Do While iter.MoveNext
                Dim item As New ConversionItem
                item.ReadXml(iter.Clone())
                ConversionItems.Add(item)
            Loop
        End If
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As MetricConversionExercise = TryCast(item, MetricConversionExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As MetricConversions = CType(MemberwiseClone(), MetricConversions)
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of MetricConversionValueSet))
        cln = CType(MyBase.Clone(cln), MetricConversions)
        Return cln
    End Function

#End Region

End Class

End Namespace
