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
''' Worksheet of conversions between metric and US customary (or imperial) units: each exercise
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

    <Browsable(True), PropertyValueDisplayedAs("US Customary", "Imperial")>
    Public Property ConversionType As ConversionTypeEnumeration = ConversionTypeEnumeration.USCustomary

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeHigh As Integer = 100

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeLow As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 4)>
    Public Property DecimalPlaces As Integer = 2

#End Region

#Region " Conversion Factors "

    ''' <summary>
    ''' Metric units in one US unit, by pair "metric|US". Capacities differ between US customary
    ''' and imperial measure; lengths and weights are the same in both.
    ''' </summary>
    Public Shared Function AcquireFactor(ByVal item As ConversionItem, ByVal conversionType As ConversionTypeEnumeration) As Decimal
        Select Case item.UnitMetric & "|" & item.UnitUS
            Case "cm|in" : Return 2.54D
            Case "m|ft" : Return 0.3048D
            Case "m|yd" : Return 0.9144D
            Case "km|mi" : Return 1.609344D
            Case "g|oz" : Return 28.349523125D
            Case "kg|lb" : Return 0.45359237D
            Case "mL|fl oz" : Return If(conversionType = ConversionTypeEnumeration.Imperial, 28.4130625D, 29.5735295625D)
            Case "L|qt" : Return If(conversionType = ConversionTypeEnumeration.Imperial, 1.1365225D, 0.946352946D)
            Case "L|gal" : Return If(conversionType = ConversionTypeEnumeration.Imperial, 4.54609D, 3.785411784D)
        End Select
        Return 1D
    End Function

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

        current = propGrid.AppendProperty(parent, 3, "US Units", Me, "ConversionType", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New PropertyRadioButtonLook
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues.Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets whether fluid ounces, quarts and gallons are US customary or imperial measures."

        current = propGrid.AppendProperty(parent, 2, "Decimal Places", Me, "DecimalPlaces", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the decimal places of each answer. Valid values: 0 to 4."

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
            valueSet.Factor = AcquireFactor(item, ConversionType)
            valueSet.ConversionDirection = ConversionDirection
            valueSet.DecimalPlaces = DecimalPlaces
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
            writer = valueSet.WriteXml(writer)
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
            valueSet.ReadXml(iter.Clone())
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
