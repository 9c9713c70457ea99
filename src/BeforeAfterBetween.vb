' Builds a worksheet exercise set in which each exercise is built from a value set holding three
' consecutive integers. The first value is drawn from a configurable range and distribution, and
' the activity type (before, after, before and after, between) is picked at random from the flags
' the user selected. Generation fills ValueSets first. CreateExercises then turns each value set
' into one exercise whose ExerciseIndex is its position, and CreateStructure and RefreshStructure
' lay the exercises out. ValueSets is the shared state: WriteElement saves it, ReadElement
' restores it, and after opening or shuffling the exercises are rebuilt from it rather than
' regenerated.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Globalization

Public Class BeforeAfterBetween
    Inherits ExerciseSet

    ''' <summary>
    ''' Generated values, one entry per exercise; CreateExercises builds the exercises from this
    ''' list, and it is the part of the set written to and read from XML.
    ''' </summary>
    Private _valueSets As New TCollection(Of BeforeAfterBetweenValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of BeforeAfterBetweenValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' GetSelectedActivityTypeArray tests ActivityType as bit flags, so several types can be
    ''' combined; the default holds the Before flag.
    ''' </summary>
    Private _activityType As BeforeAfterBetweenActivityTypeEnumerations = BeforeAfterBetweenActivityTypeEnumerations.Before
    <PropertyValueDisplayedAsAttribute("Before", "After", "Before and After", "Between")>
    <Browsable(True)>
    Public Property ActivityType As BeforeAfterBetweenActivityTypeEnumerations
        Get
            Return _activityType
        End Get
        Set(value As BeforeAfterBetweenActivityTypeEnumerations)
            _activityType = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for the first number of each value set, 99 by default; the validator limits it
    ''' to -9999 through 9999.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <Browsable(True)>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True)>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed with the digit ranges to Utilities.GetDistributedRandomInteger each time a first
    ''' value is drawn; Balanced by default.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <PropertyValueDisplayedAsAttribute("Normal", "Balanced")>
    <Browsable(True)>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's settings between the shared properties from GetInitialProperties and
    ''' GetFinalProperties; each one is bound by property name to this object and tagged
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim category As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        category = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(category, 2, "Activity", Me, NameOf(ActivityType), "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        ' Height is one row per displayed option so every checkbox shows; with the four display
        ' strings on ActivityType that is four rows.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the activity types." &
            " NOTE: If no activity types are selected, the activity will default to the Before activity type."

        ' Uses the same -9999 and 9999 limits as the validators, formatted with group separators
        ' for the current culture, for example -9,999 to 9,999 in English (United States).
        Dim valueRange As String = (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendProperty(category, 1, "Range High", Me, NameOf(RangeHigh), "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & valueRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 1, "Range Low", Me, NameOf(RangeLow), "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & valueRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 3, "Distribution", Me, NameOf(Distribution), "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Two rows, one for each of the Normal and Balanced options.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution" &
            " of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName becomes the XML element name in WriteElement; HasAnswerBank is set because
    ''' EditItem updates the answer bank by exercise index.
    ''' </summary>
    Public Sub New()
        ElementName = "BeforeAfterBetween"
        Name = "Before After Between"
        Instructions.Text = "Fill in the missing numbers."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: values must exist before CreateExercises builds one exercise per value set,
    ''' and the exercises must exist before their structure is created; the base call runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after loading, when ValueSets already holds the saved values, so the exercises are
    ''' rebuilt from those values instead of calling GenerateNewData, which keeps the opened
    ''' worksheet's numbers.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Sub CreateStructure()
        For Each Item As Exercise In Me.Items
            Item.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Only replaces ValueSets; the exercises change when CreateExercises runs afterwards.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        GenerateValues()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises entries. For each entry it draws a first value and a
    ''' random activity type, and retries while that pair matches an earlier entry. Attempts run
    ''' with counter 0 to 1000; on the last one a repeated pair is accepted and counted in
    ''' DuplicateCount, so the loop always ends.
    ''' </summary>
    Private Sub GenerateValues()

        Dim item As BeforeAfterBetweenValueSet
        Dim value1 As Integer
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh
        Dim counter As Integer
        Dim duplicate As Boolean
        Dim aTypes As New ArrayList
        aTypes = GetSelectedActivityTypeArray()
        If aTypes.Count = 0 Then Exit Sub 'prevent an infinite loop
        Dim aIndex As Integer
        Dim actualType As String = String.Empty
        ' Low is adjusted against high before the digit ranges are built, so both the ranges and
        ' every draw use the adjusted bound.
        low = Utilities.CheckMinValue(low, high)
        Dim range As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
        ' Cleared together with DuplicateCount so a regeneration starts from an empty list and a
        ' fresh count.
        ValueSets.Clear()
        DuplicateCount = 0
        For Index As Integer = 0 To (NumberOfExercises - 1)
            counter = 0
            Do
                value1 = Utilities.GetDistributedRandomInteger(low, high, Distribution, range)
                ' The result indexes aTypes, so it has to stay below aTypes.Count.
                aIndex = Utilities.GetRandomInteger(0, aTypes.Count)
                actualType = aTypes(aIndex).ToString 'assign atype randomly
                ' A candidate is a duplicate only when both the first value and the activity type
                ' match an earlier entry; 41 as before and 41 as after are both accepted.
                For K As Integer = 0 To (Index - 1)
                    If value1 = ValueSets.Item(K).Value1 And actualType = ValueSets.Item(K).ActivityType Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If duplicate = False Then
                    item = New BeforeAfterBetweenValueSet
                    item.Value1 = value1
                    ' The set holds three consecutive integers, for example 41, 42 and 43 when
                    ' value1 is 41.
                    item.Value2 = value1 + 1
                    item.Value3 = value1 + 2
                    item.ActivityType = actualType
                    ValueSets.Add(item)
                    Exit Do
                ElseIf counter = 1000 Then
                    item = New BeforeAfterBetweenValueSet
                    item.Value1 = value1
                    item.Value2 = value1 + 1
                    item.Value3 = value1 + 2
                    item.ActivityType = actualType
                    ValueSets.Add(item)
                    DuplicateCount += 1
                End If
                counter += 1
            Loop While counter <= 1000
        Next
        ' Set only when at least one forced repeat was added; this method does not reset it.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub
    ''' <summary>
    ''' Turns the ActivityType flags into the lowercase strings stored on each value set. A type is
    ''' included when all of its flag bits are set, in the order after, before, beforeAfter,
    ''' between.
    ''' </summary>
    Private Function GetSelectedActivityTypeArray() As ArrayList
        Dim activity As New ArrayList
        If (ActivityType And BeforeAfterBetweenActivityTypeEnumerations.After) = BeforeAfterBetweenActivityTypeEnumerations.After Then
            activity.Add("after")
        End If
        If (ActivityType And BeforeAfterBetweenActivityTypeEnumerations.Before) = BeforeAfterBetweenActivityTypeEnumerations.Before Then
            activity.Add("before")
        End If
        If (ActivityType And BeforeAfterBetweenActivityTypeEnumerations.BeforeAfter) = BeforeAfterBetweenActivityTypeEnumerations.BeforeAfter Then
            activity.Add("beforeAfter")
        End If
        If (ActivityType And BeforeAfterBetweenActivityTypeEnumerations.Between) = BeforeAfterBetweenActivityTypeEnumerations.Between Then
            activity.Add("between")
        End If
        If activity.Count = 0 Then 'prevent an infinite loop in GenerateValues
            activity.Add("before")
        End If
        Return activity
    End Function

    ''' <summary>
    ''' Replaces Items with one exercise per value set, in list order; ExerciseIndex is the value
    ''' set's position, which EditItem uses to find the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim counter As Integer
        Dim item As BeforeAfterBetweenExercise
        For counter = 0 To (ValueSets.Count - 1)
            item = New BeforeAfterBetweenExercise(ValueSets(counter))
            item.ExerciseIndex = counter
            Me.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Applies one currency alignment factor and the current fonts and colors to every exercise. It
    ''' then sets shared answer line widths before each exercise calculates its dimensions, so the
    ''' measured sizes include the final line width.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim Exercise As GeneralExercise
        Dim alignment As Integer = AcquireCurrencyAlignmentFactor()
        For Each Item As Exercise In Me.Items
            Exercise = Item
            Exercise.CurrencyAlignmentFactor = alignment
            Exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            Exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each Item As Exercise In Me.Items
            Exercise = Item
            Exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Works in two passes: first it finds the widest answer label, then it gives every exercise
    ''' that width so the answer lines line up. With label widths 30, 45 and 38, all three get 45.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim Exercise As Exercise
        Dim maxWidth As Integer
        Dim currentWidth As Integer
        For Each Item As Exercise In Me.Items
            Exercise = Item
            currentWidth = Exercise.AcquireAnswerLabelWidth
            If currentWidth > maxWidth Then maxWidth = currentWidth
        Next
        For Each Item As Exercise In Me.Items
            Exercise = Item
            Exercise.AnswerLineWidth = maxWidth
            Exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders ValueSets by the scrambled index list from Utilities.GetScrambledIntegers, then
    ''' rebuilds the exercises from the reordered values so their ExerciseIndex follows the new
    ''' order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection(Of BeforeAfterBetweenValueSet)
        Dim shuffledItems As New ItemCollection
        Dim scrambledNumbers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For Index As Integer = 0 To (ValueSets.Count - 1)
            shuffledValueSets.Add(CType(ValueSets.Item(scrambledNumbers.Item(Index)).Clone, BeforeAfterBetweenValueSet))
            shuffledItems.Add(CType(Me.Items.Item(scrambledNumbers.Item(Index)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Me.Items.Clear()

        For Each item As BeforeAfterBetweenValueSet In shuffledValueSets
            ValueSets.Add(CType(item.Clone, BeforeAfterBetweenValueSet))
        Next
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub

    ''' <summary>
    ''' Writes the outer element named by ElementName, then the General properties, the base content
    ''' and a ValueSets element with one child per value set. The two closing calls end ValueSets
    ''' and then the outer element, the layout ReadElement expects.
    ''' </summary>
    Public Overrides Function WriteElement(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(ElementName, "http://www.mathdocs.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.mathdocs.example")
        For Each Item As BeforeAfterBetweenValueSet In ValueSets
            writer = Item.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and base options; unlike WriteElement it writes no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Restores settings and base data, then finds the ValueSets element and reads each of its
    ''' child elements into a new value set, passing that child's own elements to ReadXml; the sets
    ''' are appended to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim iterChild As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.mathdocs.example", True)
        iterChild.MoveNext()
        iterChild = iterChild.Current.SelectChildren(XPathNodeType.Element)
        If iterChild.Count > 0 Then
            Dim valueSet As BeforeAfterBetweenValueSet
            Do While iterChild.MoveNext
                valueSet = New BeforeAfterBetweenValueSet
                Dim iter As XPathNodeIterator = iterChild.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iter)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only a BeforeAfterBetweenExercise is edited. When its editor reports a change, the answer
    ''' bank entry at its ExerciseIndex is replaced with the new formatted solution and True is
    ''' returned; otherwise the result is False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim myExercise As BeforeAfterBetweenExercise = TryCast(item, BeforeAfterBetweenExercise)
            If myExercise IsNot Nothing Then
                If myExercise.Edit Then
                    AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the field reference, so _valueSets is replaced with ValueSets.Clone
    ''' to keep the copy from sharing the original's collection; the base Clone then finishes the
    ''' copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedItem As BeforeAfterBetween = CType(MemberwiseClone(), BeforeAfterBetween)
        clonedItem._valueSets = CType(ValueSets.Clone, TCollection(Of BeforeAfterBetweenValueSet))
        clonedItem = CType(MyBase.Clone(clonedItem), BeforeAfterBetween)
        Return clonedItem
    End Function

End Class
