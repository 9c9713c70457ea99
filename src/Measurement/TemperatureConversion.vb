' Defines an exercise set of temperature conversions, the data for each exercise, and how both are
' shown in the property grid and saved as XML. TemperatureConversion fills ValueSets from its
' range settings and computes each solution at the chosen rounding. It then wraps each value set
' in a TemperatureConversionExercise and lays those out together so they share one answer-line
' width and one maximum width. The Generate, Update, SetupAfterOpen and Refresh overrides each
' rerun a different part of this chain. WriteElement and ReadElement handle the settings and value
' sets in matching order.
Imports System.ComponentModel
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid

Namespace Measurement
''' <summary>
''' Holds one set of integer readings and flags that are saved to and loaded from XML under the
''' "General" property category.
''' </summary>
Public Class ReadingThermometersValueSet
    Implements ICloneable

    Private _fahrenheitValue As Integer
    Private _celsiusValue As Integer
    Private _activity As Integer
    Private _scale As Integer
    Private _scaleForTask As Boolean

    <Browsable(True)>
    Public Property FahrenheitValue() As Integer
        Get
            Return _fahrenheitValue
        End Get
        Set(ByVal value As Integer)
            _fahrenheitValue = value
        End Set
    End Property

    <Browsable(True)>
    Public Property CelsiusValue() As Integer
        Get
            Return _celsiusValue
        End Get
        Set(ByVal value As Integer)
            _celsiusValue = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Activity() As Integer
        Get
            Return _activity
        End Get
        Set(ByVal value As Integer)
            _activity = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Scale() As Integer
        Get
            Return _scale
        End Get
        Set(ByVal value As Integer)
            _scale = value
        End Set
    End Property

    <Browsable(True)>
    Public Property ScaleForTask() As Boolean
        Get
            Return _scaleForTask
        End Get
        Set(ByVal value As Boolean)
            _scaleForTask = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the "General" properties in a ValueSet element, so ReadXml expects an iterator over
    ''' that element's property children.
    ''' </summary>
    Public Function WriteXml(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        myWriter.WriteStartElement("ValueSet")

        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")

        myWriter.WriteEndElement()

        Return myWriter
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
        End If

    End Sub

    ''' <summary>
    ''' All fields are Integer or Boolean, so the member-wise copy shares no state with the
    ''' original.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As ReadingThermometersValueSet
        copy = CType(Me.MemberwiseClone, ReadingThermometersValueSet)
        Return copy
    End Function

End Class

''' <summary>
''' Exercise set whose range and rounding settings drive how value sets are generated, solved, laid
''' out and saved.
''' </summary>
Public Class TemperatureConversion
    Inherits DocData.ExerciseSet

    Private _valueSets As New MyCollections.TCollection(Of TemperatureConversionValueSet)
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of TemperatureConversionValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Mixed gives each generated exercise its own direction rather than fixing one for the whole
    ''' set.
    ''' </summary>
    Private _task As TemperatureConversionTaskEnumeration = TemperatureConversionTaskEnumeration.FahrenheitToCelsius
    <Browsable(True), PropertyValueDisplayedAs("Fahrenheit to Celsius", "Celsius to Fahrenheit", "Mixed")>
    Public Property Task() As TemperatureConversionTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As TemperatureConversionTaskEnumeration)
            _task = value
        End Set
    End Property

    Private _fahrenheitRangeHigh As Integer = 120
    ''' <summary>
    ''' The validator's -148 to 220 bounds are repeated in the grid comment text built in
    ''' GetProperties, so a change to either should be made in both places.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -148, 220)>
    Public Property FahrenheitRangeHigh() As Integer
        Get
            Return _fahrenheitRangeHigh
        End Get
        Set(ByVal value As Integer)
            _fahrenheitRangeHigh = value
        End Set
    End Property

    Private _fahrenheitRangeLow As Integer = -40
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -148, 220)>
    Public Property FahrenheitRangeLow() As Integer
        Get
            Return _fahrenheitRangeLow
        End Get
        Set(ByVal value As Integer)
            _fahrenheitRangeLow = value
        End Set
    End Property

    Private _celsiusRangeHigh As Integer = 50
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -100, 100)>
    Public Property CelsiusRangeHigh() As Integer
        Get
            Return _celsiusRangeHigh
        End Get
        Set(ByVal value As Integer)
            _celsiusRangeHigh = value
        End Set
    End Property

    Private _celsiusRangeLow As Integer = -40
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -100, 100)>
    Public Property CelsiusRangeLow() As Integer
        Get
            Return _celsiusRangeLow
        End Get
        Set(ByVal value As Integer)
            _celsiusRangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the decimal places on each value set before its conversion is calculated.
    ''' </summary>
    Private _roundAnswersTo As Integer = 3
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 6)>
    Public Property RoundAnswersTo() As Integer
        Get
            Return _roundAnswersTo
        End Get
        Set(ByVal value As Integer)
            _roundAnswersTo = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the grid rows between GetInitialProperties and GetFinalProperties. Range and task
    ''' rows are tagged ExerciseSetGenerate because they change which values are drawn.
    ''' RoundAnswersTo is tagged ExerciseSetUpdate because it only changes how existing values are
    ''' solved.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propEnum As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        Dim rangeProperty As PropertyEnumerator = Nothing

        propEnum = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(propEnum, 3, "Conversion Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives the radio-button row one line per displayed option; the three Task labels make it
        ' three lines tall.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines the direction of the conversion."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendSubCategory(propEnum, 1, "Fahrenheit Range")
        ' Formats the validator limits for the current culture with no decimals, giving for
        ' example "-148 to 220".
        Dim msg As String = (-148).ToString("N0", CultureInfo.CurrentCulture) _
            & " to " _
            & (220).ToString("N0", CultureInfo.CurrentCulture)
        rangeProperty = propGrid.AppendProperty(prop, 1, "Range High", Me, "FahrenheitRangeHigh", "")
        rangeProperty.Property.Comment = "Sets the high end of the value range. Valid range: " & msg
        rangeProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        rangeProperty = propGrid.AppendProperty(prop, 1, "Range Low", Me, "FahrenheitRangeLow", "")
        rangeProperty.Property.Comment = "Sets the low end of the value range. Valid range: " & msg
        rangeProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendSubCategory(propEnum, 1, "Celsius Range")
        msg = (-100).ToString("N0", CultureInfo.CurrentCulture) _
            & " to " _
            & (100).ToString("N0", CultureInfo.CurrentCulture)
        rangeProperty = propGrid.AppendProperty(prop, 1, "Range High", Me, "CelsiusRangeHigh", "")
        rangeProperty.Property.Comment = "Sets the high end of the value range. Valid range: " & msg
        rangeProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        rangeProperty = propGrid.AppendProperty(prop, 1, "Range Low", Me, "CelsiusRangeLow", "")
        rangeProperty.Property.Comment = "Sets the low end of the value range. Valid range: " & msg
        rangeProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate


        prop = propGrid.AppendProperty(propEnum, 4, "Round Answers To", Me, "RoundAnswersTo", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Determines the maximum number of decimal places solution values " _
            & "should be rounded to. Valid values are 0 to 6."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName becomes the XML element name written by WriteElement.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "Measurement.TemperatureConversion"
        Name = "Temperature Conversion"
        Instructions.Text = "Convert the given temperatures."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Full regeneration: new values, then their solutions, exercises and structure, in that order,
    ''' before the base class finishes.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets were already read from the file, so no new data is drawn. Solutions, exercises
    ''' and layout are rebuilt from the loaded values.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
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
    ''' Reuses the existing values and only recomputes solutions, for example after RoundAnswersTo
    ''' changes, so the exercises keep their numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Replaces all value sets with NumberOfExercises new ones. Each value is drawn from the
    ''' Fahrenheit or Celsius range, depending on its direction.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Generate new data
        ValueSets.Clear()
        Dim newValueSet As TemperatureConversionValueSet
        Dim val As Integer
        Dim highFahrenheit As Integer = FahrenheitRangeHigh
        Dim lowFahrenheit As Integer = FahrenheitRangeLow
        ' CheckMinValue adjusts the low end against the high end before any values are drawn.
        lowFahrenheit = MyMath.Utilities.CheckMinValue(lowFahrenheit, highFahrenheit)
        Dim highCelsius As Integer = CelsiusRangeHigh
        Dim lowCelsius As Integer = CelsiusRangeLow
        lowCelsius = MyMath.Utilities.CheckMinValue(lowCelsius, highCelsius)

        ' DuplicateCount counts only exercises that could not avoid a repeat. ShowDuplicates is
        ' set to True when that count is positive, but it is not cleared here.
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            newValueSet = New TemperatureConversionValueSet

            Select Case Task
                Case TemperatureConversionTaskEnumeration.FahrenheitToCelsius
                    newValueSet.Task = TemperatureConversionTaskEnumeration.FahrenheitToCelsius
                Case TemperatureConversionTaskEnumeration.CelsiusToFahrenheit
                    newValueSet.Task = TemperatureConversionTaskEnumeration.CelsiusToFahrenheit
                Case TemperatureConversionTaskEnumeration.Mixed
                    ' In Mixed mode the direction is drawn per exercise from two choices.
                    newValueSet.Task = CType(MyRandom.Next(2), TemperatureConversionTaskEnumeration)
            End Select

            ' Allows 11 draws (j from 0 to 10) to find a value not already used. If every draw
            ' repeats, the last value is kept anyway and counted as a duplicate.
            For j As Integer = 0 To 10
                If newValueSet.Task = TemperatureConversionTaskEnumeration.FahrenheitToCelsius Then
                    val = MyRandom.Next(lowFahrenheit, highFahrenheit + 1)
                Else
                    val = MyRandom.Next(lowCelsius, highCelsius + 1)
                End If
                newValueSet.ConversionValue = val
                If IsDuplicate(newValueSet) Then
                    If j = 10 Then
                        DuplicateCount += 1
                    End If
                Else
                    Exit For
                End If
            Next

            ValueSets.Add(newValueSet)
        Next

        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Compares only ConversionValue against the sets already added, regardless of direction. A
    ''' Fahrenheit 32 and a Celsius 32 therefore count as duplicates.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As TemperatureConversionValueSet) As Boolean
        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets(i).ConversionValue = valueSet.ConversionValue Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' MaxDecimalPlaces must be set before CalculateConversion so that each solution uses the
    ''' current rounding.
    ''' </summary>
    Private Sub SetSolutions()

        For Each valueSet As TemperatureConversionValueSet In ValueSets
            valueSet.MaxDecimalPlaces = RoundAnswersTo
            valueSet.CalculateConversion()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from ValueSets in order. ExerciseIndex records each exercise's position,
    ''' which EditItem uses to update the matching answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()

        Items.Clear()
        Dim newExercise As TemperatureConversionExercise

        For i As Integer = 0 To ValueSets.Count - 1
            newExercise = New TemperatureConversionExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next

    End Sub

    Public Sub CreateStructure()
        Dim ex As Items.Exercise

        For Each item As Items.Item In Items
            ex = CType(item, Items.Exercise)
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and numbering first, then answer lines, so each exercise measures itself after
    ''' its answer-line width is set. Finally every exercise gets the widest OuterWidth. For
    ''' example, outer widths of 80, 120 and 95 give all three a MaxWidth of 120.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim ex As TemperatureConversionExercise
        For Each item As Items.Item In Items
            ex = CType(item, TemperatureConversionExercise)
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        'CalculateDimensions
        For Each item As Items.Item In Items
            ex = CType(item, TemperatureConversionExercise)
            ex.CalculateDimensions()
        Next

        'Calculate Maximum Width
        Dim maxWidth As Integer
        For Each item As Items.Item In Items
            ex = CType(item, TemperatureConversionExercise)
            If maxWidth < ex.OuterWidth Then
                maxWidth = ex.OuterWidth
            End If
        Next
        For Each item As Items.Item In Items
            ex = CType(item, TemperatureConversionExercise)
            ex.MaxWidth = maxWidth
        Next

    End Sub


    ''' <summary>
    ''' Sets every answer line to the widest answer label so the lines align. With labels 40 and 55
    ''' wide, both lines become 55.
    ''' </summary>
    Public Sub SetAnswerLines()

        'Find Longest Answer Label
        Dim labelWidth As Integer
        Dim testLabelWidth As Integer
        Dim ex As Items.Exercise
        For Each ex In Items
            testLabelWidth = ex.AcquireAnswerLabelWidth
            If testLabelWidth > labelWidth Then
                labelWidth = testLabelWidth
            End If
        Next

        For Each ex In Items
            ex.AnswerLineWidth = labelWidth
            ex.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    ''' <summary>
    ''' Reorders value sets using a scrambled index sequence. The exercises are then rebuilt from
    ''' the new order, so each ExerciseIndex matches its new position.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim newValueSets As New MyCollections.TCollection(Of TemperatureConversionValueSet)
        Dim newItems As New Items.ItemCollection

        'Create sequence
        Dim indices As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        'Shuffle
        For i As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken so the new order does not share objects with the collection about
            ' to be cleared.
            newValueSets.Add(CType(ValueSets(indices(i)).Clone, TemperatureConversionValueSet))
            newItems.Add(CType(Items(indices(i)).Clone, Items.Exercise))
        Next

        'Load to original collection
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As TemperatureConversionValueSet In newValueSets
            ValueSets.Add(CType(valueSet.Clone, TemperatureConversionValueSet))
        Next

        CreateExercises()
        CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the settings, then the base class content, then a ValueSets element holding one child
    ''' per value set. ReadElement reads these back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Add ElementName
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write element specific values
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write components of base class
        writer = MyBase.WriteElement(writer)

        'Write Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As TemperatureConversionValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads settings and base content, then turns each child element of the first ValueSets
    ''' descendant into a new value set. Loaded sets are appended to ValueSets, which is not cleared
    ''' here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'Read base class components
            MyBase.ReadElement(iterator)

            'Read Value Sets
            Dim valueSetsIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetsIterator.MoveNext()
            Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            If valueSetIterator.Count > 0 Then
                Dim valueSet As TemperatureConversionValueSet
                Do While valueSetIterator.MoveNext
                    valueSet = New TemperatureConversionValueSet
                    ' Each value-set element's child elements are its property values, which is
                    ' the form ReadXml expects.
                    Dim propIterator As System.Xml.XPath.XPathNodeIterator = valueSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(propIterator)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when an exercise of this type is edited and the edit is accepted. In that
    ''' case the answer-bank entry at its ExerciseIndex is replaced with the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If Not item Is Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim ex As TemperatureConversionExercise = TryCast(item, TemperatureConversionExercise)
                If Not ex Is Nothing Then
                    If ex.Edit Then
                        'UpdateDocument
                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function EditElement1() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave the copy holding the same ValueSets collection, so the copy is
    ''' given a cloned collection before the base class finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim temp As TemperatureConversion
        temp = CType(Me.MemberwiseClone, TemperatureConversion)

        temp._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of TemperatureConversionValueSet))
        temp = CType(MyBase.Clone(temp), TemperatureConversion)
        Return temp
    End Function

End Class

End Namespace
