' Builds a set of circle exercises from randomly generated radii and keeps them in step with the
' settings shown on a property grid. ValueSets is the shared source data: GenerateNewData,
' ReadElement and Shuffle fill it, and CreateExercises rebuilds Items from it with one
' CirclesExercise per value set, in the same order. A new set is built in this order: radii, then
' solutions (unit, displayed radius or diameter, task and pi), then exercises, then per-item
' structure, then the base class. Refresh and SetupAfterOpen only re-apply layout, which ends with
' every answer line sized to the widest answer label. The settings are written to and read from
' XML under the "General" category, and the value sets are written as a separate child element.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters

Public Class Circles
    Inherits DocData.ExerciseSet

#Region "Variables"

    ''' <summary>
    ''' Source data for the exercises; Items is always rebuilt from this collection, so any change
    ''' to it must be followed by CreateExercises and CreateStructure.
    ''' </summary>
    Private _valueSets As New TCollection(Of CirclesValueSet)
    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    ''' <summary>
    ''' Kept as text and copied unchanged into each value set; the grid offers 3.14, 3.142, 3.1416
    ''' and 3.14159.
    ''' </summary>
    Private _piValue As String = "3.14"
    ''' <summary>
    ''' RangeLow and RangeHigh bound the random integers before decimal scaling; the grid validator
    ''' limits each to 1 to 999.
    ''' </summary>
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Number of decimal places, held as text and handed to AcquireDecimalMultipliers when radii
    ''' are generated.
    ''' </summary>
    Private _decimals As String = 0
    ''' <summary>
    ''' Drawing space for each circle in hundredths of an inch, limited to 50 to 500 by the grid
    ''' validator.
    ''' </summary>
    Private _circleDisplaySize As Integer = 160
    Private _displayedValues As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Radius
    ''' <summary>
    ''' May hold several units separated by '|'; a value such as "cm|mm" lets each circle get either
    ''' unit.
    ''' </summary>
    Private _measurementUnits As String = "cm"

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        ElementName = "Circles"
        Name = "Circles"

        ' Matches the default CircumferenceAndArea task; the Task setter does not rewrite this
        ' text.
        Instructions.Text = "Calculate the circumference and area of each circle."

        HasAnswerBank = True

    End Sub

#End Region

#Region "Exercise Set Tasks Overrides"

    Public Overrides Sub ExerciseSetGenerate()

        'Generate a new set of number pairs.
        GenerateNewData()
        'Set solutions here because sometimes randomly-generated data results
        '  in the same answer, puting the answer in the answer bank twice.
        SetSolutions()

        'Create the exercises.
        CreateExercises()
        ' Must follow CreateExercises, because it walks the Items collection that CreateExercises
        ' has just rebuilt.
        CreateStructure()

        ' The base class runs last, after solutions and exercises for the new radii exist.
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Opening a file draws no new radii; exercises are rebuilt from the value sets that
    ''' ReadElement loaded, so saved values are kept.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        CreateExercises()
        CreateStructure()

        ' Applies fonts, colors, circle size and dimensions, which the freshly created exercises
        ' do not yet have.
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Leaves radii and solutions alone and only reformats and re-measures the existing exercises.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Keeps the radii but re-runs SetSolutions, so units and the radius-or-diameter choice are
    ''' drawn again.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetSolutions()

        'Do this last so that answer bank gets set LAST.
        MyBase.ExerciseSetUpdate()

    End Sub

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Generates unique radii.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim valueSet As CirclesValueSet
        Dim radius As Decimal

        ' Copied to locals so that CheckMinValue can adjust the low bound without changing the
        ' stored RangeLow.
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh

        'Check to see if the user has been naughty.
        lowValue = Utilities.CheckMinValue(lowValue, highValue)

        'Acquire distribution ranges.
        Dim digitRangeCollection As TCollection(Of DigitRange) = Utilities.SetRanges(lowValue, highValue)
        Dim duplicateFound As Boolean
        Dim counter As Integer

        'Acquire counters for creating random numbers with appropriate decimal places.
        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        ' Cleared first so that indexes 0 to i - 1 in the duplicate check hold exactly the radii
        ' drawn in this run.
        ValueSets.Clear()
        ' Reset for each generation; ShowDuplicates is only ever set to True below, never cleared
        ' here.
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1

            ' Counts duplicate draws for the current exercise only.
            counter = 0

            ' A unique radius is added at once and ends the loop. Duplicates are redrawn, and the
            ' duplicate found when counter is 1000 (the 1001st) is added anyway and counted;
            ' counter then becomes 1001 and the loop ends. So when the range yields fewer distinct
            ' radii than NumberOfExercises, each surplus exercise ends up with a counted
            ' duplicate.
            Do

                'Acquire a random integer, convert to Decimal.
                radius = Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, digitRangeCollection)
                'Put a decimal point in the random integer.
                radius *= decimalMultipliers(Utilities.GetRandomCounter100())

                ' For the first exercise this loop is empty and duplicateFound is still its
                ' initial False, so the first radius is always accepted.
                For j As Integer = 0 To i - 1

                    'Compare with all previous values.
                    If radius = ValueSets(j).Radius Then
                        ' Only this exit leaves the flag True; any later non-matching value would
                        ' reset it.
                        duplicateFound = True
                        Exit For
                    Else
                        ' Each non-matching comparison sets False, so after a full pass the flag
                        ' is False only when no earlier radius matched.
                        duplicateFound = False
                    End If
                Next

                If Not duplicateFound Then
                    'Add a valueSet.
                    valueSet = New CirclesValueSet()
                    valueSet.Radius = radius
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' Exactly one forced add per exercise: counter passes 1000 on the very next
                    ' line, so this branch cannot run twice.
                    If counter = 1000 Then
                        'Add a valueSet.
                        valueSet = New CirclesValueSet()
                        valueSet.Radius = radius
                        ValueSets.Add(valueSet)

                        DuplicateCount += 1
                    End If
                    counter += 1
                End If

            Loop While counter <= 1000

        Next

        'Set flag to inform user about duplicates.
        If DuplicateCount > 0 Then
            ' Lets the user be told that some radii repeat.
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Units are assigned first for all sets, then each set gets its displayed value, task and pi
    ''' before CalculateSolution, which is the last step for each set.
    ''' </summary>
    Private Sub SetSolutions()

        AcquireRandomMeasurementUnits()

        For Each valueSet As CirclesValueSet In ValueSets
            If DisplayedValues = CirclesDisplayedValuesEnumeration.RadiusAndDiameter Then
                ' With the RadiusAndDiameter setting each circle independently shows one measure:
                ' 0 picks Diameter and any other result picks Radius.
                Dim value As Integer = MyRandom.Next(2)
                If value = 0 Then
                    valueSet.DisplayedValue = CirclesDisplayedValuesEnumeration.Diameter
                Else
                    valueSet.DisplayedValue = CirclesDisplayedValuesEnumeration.Radius
                End If
            Else
                valueSet.DisplayedValue = DisplayedValues
            End If
            ' Runs after DisplayedValue is assigned, because the choice just made decides which
            ' measure it sets.
            valueSet.SetDisplayValue()
            valueSet.Task = Task
            valueSet.PiValue = PiValue
            valueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Splits MeasurementUnits on '|' and gives each value set one of the pieces at random; a value
    ''' with no separator, such as the default "cm", gives every set that unit.
    ''' </summary>
    Private Sub AcquireRandomMeasurementUnits()

        Dim counter As Integer
        Dim units() As String
        Dim seperator As Char = "|"c

        units = MeasurementUnits.Split(seperator)

        Dim unitCount As Integer = units.Length

        For Each valueSet As CirclesValueSet In ValueSets
            ' Used as an index into the split units, so each set gets one of the listed units.
            counter = MyRandom.Next(unitCount)
            valueSet.MeasurementUnit = units(counter)
        Next

    End Sub

#End Region

#Region "Custom Functions"

    ''' <summary>
    ''' Creates a collection of CirclesExercises.
    ''' </summary>
    Public Sub CreateExercises()

        Dim exercise As CirclesExercise

        ' Items is emptied and rebuilt so that it always mirrors ValueSets one to one.
        Me.Items.Clear()

        For i As Integer = 0 To ValueSets.Count - 1

            exercise = New CirclesExercise(ValueSets(i))
            ' The index ties the exercise to its answer bank entry; EditItem uses it to replace
            ' that entry.
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)

        Next

    End Sub

    ''' <summary>
    ''' Brings in items. Set Rectangles and overall ProblemHeight and ProblemWidth.
    ''' </summary>
    Public Sub CreateStructure()

        Dim ex As Exercise

        'Set structure.
        For Each item As Item In Me.Items
            ' Every item is treated as an Exercise, which holds because CreateExercises adds only
            ' CirclesExercise objects.
            ex = CType(item, Exercise)
            ex.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the problem set's graphical structure.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim ex As CirclesExercise

        For Each item As Item In Items

            ' The cast to CirclesExercise is needed for its circle-specific formatting methods.
            ex = CType(item, CirclesExercise)

            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDisplaySize)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

            ' Measured after the format and number are applied, so the new font and circle size
            ' are included.
            ex.CalculateDimensions()

        Next

        ' Runs after all exercises are reformatted, so the label widths it measures reflect the
        ' new fonts.
        SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Sets the answer lines for the exercises.
    ''' </summary>
    Public Sub SetAnswerLines()

        Dim ex As Exercise
        ' Starts at 0, so with no items nothing is set, and a label width of 0 or less never
        ' raises it.
        Dim maxWidth As Integer
        Dim CalcWidth As Integer

        'Recalculate AnswerLabelX and AnswerLabelY values needed.
        For Each item As Item In Items

            ' The first pass finds the widest answer label; for widths 40, 55 and 48 every
            ' exercise then gets 55.
            ex = CType(item, Exercise)
            CalcWidth = ex.AcquireAnswerLabelWidth()

            If CalcWidth > maxWidth Then
                maxWidth = CalcWidth
            End If

        Next

        ' The second pass gives every exercise the same width so the answer lines line up.
        For Each item As Item In Items
            ex = CType(item, Exercise)

            ex.AnswerLineWidth = maxWidth
            ex.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

#End Region

#Region "Overridden Functions"

    ''' <summary>
    ''' Scrambles the exercises.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim newValueSets As New TCollection(Of CirclesValueSet)
        Dim newExercises As New ItemCollection
        ' Holds the value-set indexes in random order; position i of the result takes value set
        ' scrambledArray(i).
        Dim scrambledArray As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        'Put the value sets and the exercises in a random order.
        For i As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken before the originals are cleared, so the copies outlive
            ' ValueSets.Clear.
            newValueSets.Add(CType(ValueSets(scrambledArray(i)).Clone, CirclesValueSet))
            newExercises.Add(CType(Items(scrambledArray(i)).Clone, Exercise))
        Next

        'Clear the value sets and the exercises.
        ValueSets.Clear()
        Items.Clear()

        'Put the value sets and the exercises back.
        For Each valueSet As CirclesValueSet In newValueSets
            ' Refills ValueSets in the scrambled order.
            ValueSets.Add(CType(valueSet.Clone, CirclesValueSet))
        Next
        ' Exercises are rebuilt from the reordered value sets, so ExerciseIndex follows the new
        ' order.
        CreateExercises()
        CreateStructure()

    End Sub

#End Region

#Region "Read/Write Options"

    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write start of module element.

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write General category values.

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Base content is written inside this element, between the General properties and the
        ' ValueSets element; ReadElement expects this layout.
        writer = MyBase.WriteElement(writer)

        ' Wraps every value set in one ValueSets element so that ReadElement can find them as its
        ' child elements.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each valueSet As CirclesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next

        writer.WriteEndElement() 'ValueSets

        'Close
        writer.WriteEndElement()  'Name

        Return writer

    End Function

    ''' <summary>
    ''' Writes the settings only, without value sets, so the options can be reused without the
    ''' generated data.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write All properties of this class.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim iterator2 As XPathNodeIterator

            ' Takes the first ValueSets element below the current node; MoveNext positions the
            ' iterator on it.
            iterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iterator2.MoveNext()

            Dim iter As XPathNodeIterator = iterator2.Current.SelectChildren(XPathNodeType.Element)

            ' Each child element is one value set, and its own child elements are passed to
            ' ReadXml.
            If iter.Count > 0 Then

                Dim valueSet As CirclesValueSet

                Do While iter.MoveNext()

                    valueSet = New CirclesValueSet
                    iterator2 = iter.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(iterator2)
                    ValueSets.Add(valueSet)

                Loop

            End If

        End If

    End Sub

    ''' <summary>
    ''' The counterpart of WriteOptions: settings only, with no value sets read.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)

        End If

    End Sub

#End Region

#Region "Edit Item"

    ''' <summary>
    ''' Returns True only when the item is a CirclesExercise and its Edit call returns True; that
    ''' exercise's answer bank entry is then replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean

        If item IsNot Nothing Then

            If item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim circleExercise As CirclesExercise = TryCast(item, CirclesExercise)
                If circleExercise IsNot Nothing Then
                    If circleExercise.Edit Then
                        AnswerBank.ChangeAnswerBank(circleExercise.ExerciseIndex, circleExercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If

            End If

        End If

        Return False

    End Function

#End Region

#Region "Property Grid Related"

    ''' <summary>
    ''' Read-only reference; callers change the contents, never the collection object itself.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of CirclesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Circumference", "Area", "Circumference and Area")>
    Public Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(value As CirclesTaskEnumeration)
            _task = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("3.14", "3.142", "3.1416", "3.14159")>
    Public Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(value As String)
            _piValue = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)>
    Public Property CircleDisplaySize() As Integer
        Get
            Return _circleDisplaySize
        End Get
        Set(value As Integer)
            _circleDisplaySize = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Radius", "Diameter", "Radius and Diameter")>
    Public Property DisplayedValues() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set(value As CirclesDisplayedValuesEnumeration)
            _displayedValues = value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorMeasurementUnits), GetType(Drawing.Design.UITypeEditor))>
    Public Property MeasurementUnits() As String
        Get
            Return _measurementUnits
        End Get
        Set(value As String)
            _measurementUnits = value
        End Set
    End Property

    ''' <summary>
    ''' Entries appear in the order they are appended, between the base class's initial and final
    ''' properties. Each one carries a PropertyTagEnumeration tag: Generate, Update or Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        category = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(category, 3, "Task", Me, "Task", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Gives the row one line per option so that all radio buttons show; Task has three
        ' options, PiValue has four.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the specific task for this activity."

        propEnum = propGrid.AppendProperty(category, 3, "Value of Pi", Me, "PiValue", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the value of Pi."

        ' Formatted with the current culture so that the text matches the 1 to 999 validator in
        ' the user's number style.
        Dim rangeText As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(category, 1, "Radius Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 1, "Radius Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."

        propEnum = propGrid.AppendProperty(category, 5, "Circle Display Size", Me, "CircleDisplaySize", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the size of the space in which the circle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        propEnum = propGrid.AppendProperty(category, 3, "Displayed Values", Me, "DisplayedValues", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the displayed values."

        propEnum = propGrid.AppendProperty(category, 1, "Measurement Units", Me, "MeasurementUnits", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the unit of measurement."

        GetFinalProperties(propGrid)

    End Sub

#End Region

    Public Overrides Function Clone() As Object

        Dim circleExerciseSet As Circles = CType(MemberwiseClone(), Circles)
        ' Replaces the collection reference that MemberwiseClone shares with the original by the
        ' result of ValueSets.Clone.
        circleExerciseSet._valueSets = CType(ValueSets.Clone, TCollection(Of CirclesValueSet))

        circleExerciseSet = CType(MyBase.Clone(circleExerciseSet), Circles)

        Return circleExerciseSet

    End Function

End Class
