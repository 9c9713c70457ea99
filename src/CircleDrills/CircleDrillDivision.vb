' Holds a division circle-drill exercise set: its settings for the target number and the ring
' numbers, the value sets generated from them, and the exercises built from those value sets.
' GenerateNewData fills ValueSets. SetSolutions marks each set as division and has it compute its
' answer. CreateExercises rebuilds Items so that it matches ValueSets one to one, by index.
' CreateStructure and RefreshStructure then lay the exercises out using the appearance settings.
' Settings are saved and loaded through the "General" property group, and the value sets are
' written under a ValueSets element that ReadElement later looks for.
Imports System.Xml
Imports System.Xml.XPath
Imports Keyoti.RapidSpell
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.XmlUtilities
Imports VisualHint.SmartPropertyGrid
Imports PropertyGrid = VisualHint.SmartPropertyGrid.PropertyGrid

Namespace CircleDrills
''' <summary>
''' Items must always mirror ValueSets by position, so every method that reorders or replaces
''' ValueSets rebuilds Items afterwards.
''' </summary>
Public Class CircleDrillDivision
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' The generated data behind every exercise; Clone gives each copy its own cloned collection
    ''' rather than sharing this one.
    ''' </summary>
    Private _valueSets As TCollection(Of CircleDrillValueSet)
    ''' <summary>
    ''' When True, GenerateNewData keeps the existing target numbers and only generates targets for
    ''' exercises that lack one.
    ''' </summary>
    Private _lockEdit As Boolean
    ''' <summary>
    ''' Default target range is 1 to 10; the low bound is run through CheckMinValue against the high
    ''' bound before it is used.
    ''' </summary>
    Private _targetRangeHigh As Integer = 10
    Private _targetRangeLow As Integer = 1
    Private _targetDistribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Decimal places are kept as a string because that is what AcquireDecimalMultipliers receives.
    ''' </summary>
    Private _targetDecimals As String = CStr(0)
    Private _rangeHigh As Integer = 10
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' Diameter in hundredths of an inch, passed to each exercise in RefreshStructure; the property
    ''' validator limits it to 100 to 700.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300

    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Binds grid rows to this object's properties by name, so the property-name strings below must
    ''' match the public properties declared further down.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim root As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        Dim subEnum As PropertyEnumerator = Nothing

        ' sets the root to the location of the base exerciseset's
        ' general, appearance, etc categories
        root = GetInitialProperties(propGrid)

        Dim s As String
        ' Builds the range hint shown in the comments, formatted in the current culture to match
        ' the -9999 to 9999 validators, e.g. "-9,999 to 9,999" under en-US.
        s = CInt(-9999).ToString("N0", Globalization.CultureInfo.CurrentCulture) _
            & " to " & CInt(9999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(root, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' The diameter only affects layout through RefreshStructure, so it carries the Refresh
        ' tag, while the range, distribution and decimal rows carry ExerciseSetGenerate.
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). " _
        & "Valid values: 100 - 700."

        ' target number
        propEnum = propGrid.AppendSubCategory(root, 1, "Target Number")
        ' The lock row has no ExerciseSetGenerate tag; it is only read the next time
        ' GenerateNewData runs.
        subEnum = propGrid.AppendProperty(propEnum, 2, "Locked", Me, "LockEdit", "")
        subEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subEnum.Property.Value.Look = New PropertyCheckboxLook()
        subEnum.Property.Comment = "Lock the target numbers at their current values. " _
            & "If locked, generating new values or changes to range or distribution will have no effect on " _
            & "the target numbers."
        subEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "TargetRangeHigh", "")
        subEnum.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & s
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "TargetRangeLow", "")
        subEnum.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & s
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, "TargetDistribution", "")
        subEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Makes the row tall enough for one radio button per displayed value, which is two for the
        ' "Normal"/"Balanced" choices.
        subEnum.Property.HeightMultiplier = subEnum.Property.Value.GetDisplayedValues.Length
        subEnum.Property.Comment = "Determines whether the target number has a " _
            & "normal or balanced distribution of values across the selected range."
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "TargetDecimals", "")
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum.Property.Comment = "Sets the number of decimal places in the target number."

        ' numbers
        propEnum = propGrid.AppendSubCategory(root, 1, "Ring Numbers")
        subEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        subEnum.Property.Comment = "Sets the high end of the value range. Valid range: " & s
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        subEnum.Property.Comment = "Sets the low end of the value range. Valid range: " & s
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, "Distribution", "")
        subEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subEnum.Property.Value.Look = New PropertyRadioButtonLook()
        subEnum.Property.HeightMultiplier = subEnum.Property.Value.GetDisplayedValues.Length
        subEnum.Property.Comment = "Determines whether numbers have a " _
            & "normal or balanced distribution of values across the selected range."
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum.Property.Comment = "Sets the number of decimal places in each number."

        ' set the root just before the rules
        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Defaults to two exercises, with no answer bank and no duplicate warning; ElementName becomes
    ''' the XML element name in WriteElement.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _valueSets = New TCollection(Of CircleDrillValueSet)
        Me.ElementName = "CircleDrills.CircleDrillDivision"
        Me.Name = "Circle Drills Division"
        Me.NumberOfExercises = 2
        Me.Instructions.Text = "Divide."
        Me.HasAnswerBank = False
        Me.HasDuplicateWarning = False
    End Sub

    ''' <summary>
    ''' Runs in this order: new data first, then solutions on the value sets, and only then
    ''' exercises and their structure built from those sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets were already filled by ReadElement, so no new data is generated; the steps only
    ''' rebuild solutions, exercises and layout from the loaded sets.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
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
    ''' Recomputes answers on the existing value sets without regenerating numbers or rebuilding
    ''' exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Each candidate is a distributed random integer scaled by a randomly chosen multiplier from
    ''' the decimals setting. A value is retried until it is not a duplicate, with at most 101
    ''' tries, and the last try is kept even if it is still a duplicate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As CircleDrillValueSet
        Dim rangeHigh As Integer
        Dim rangeLow As Integer
        Dim target As Decimal                'Target
        Dim targetArray As List(Of Decimal)
        Dim targetRanges As TCollection(Of DigitRange)
        Dim targetMultipliers As Decimal()

        rangeLow = TargetRangeLow
        rangeHigh = TargetRangeHigh
        targetArray = New List(Of Decimal)
        rangeLow = Utilities.CheckMinValue(rangeLow, rangeHigh)
        targetRanges = Utilities.SetRanges(rangeLow, rangeHigh)
        targetMultipliers = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

        Dim ring As Decimal      'ring
        Dim ringArray As List(Of Decimal)
        Dim ringRanges As TCollection(Of DigitRange)
        Dim ringMultipliers As Decimal()

        Dim ringRangeLow As Integer
        Dim ringRangeHigh As Integer

        ringArray = New List(Of Decimal)
        ringRangeLow = RangeLow
        ringRangeHigh = RangeHigh
        ringRangeLow = Utilities.CheckMinValue(ringRangeLow, ringRangeHigh)
        ringRanges = Utilities.SetRanges(ringRangeLow, ringRangeHigh)
        ringMultipliers = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)

        Dim valueSetCount As Integer

        'if locked, don't remove items just because new exercises are wanted
        'remove them when new values for exercises are computed.
        If LockEdit = False Then
            valueSetCount = NumberOfExercises
        Else
            valueSetCount = NumberOfExercises - ValueSets.Count
            If valueSetCount < 0 Then valueSetCount = 0
            'copy current target numbers
            For i As Integer = 0 To ValueSets.Count - 1
                targetArray.Add(ValueSets(i).Target)
            Next
        End If

        For i As Integer = 0 To valueSetCount - 1
            ' Counter runs 0 to 100, so there are 101 attempts; the candidate is appended after
            ' the loop whether or not a unique one was found.
            For counter As Integer = 0 To 100
                target = CDec(Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, _
                                                                    TargetDistribution, targetRanges))
                ' Multiplying the integer by a multiplier is how decimal places enter the value;
                ' with zero decimals the candidate stays an integer as far as the multipliers
                ' allow.
                target *= targetMultipliers(Utilities.GetRandomCounter100)
                If IsDuplicate(target, targetArray) = False Then Exit For
            Next
            targetArray.Add(target)
        Next

        ' Clearing must come after the locked targets were copied out above; clearing earlier
        ' would lose them.
        ValueSets.Clear()

        Me.DuplicateCount = 0

        ' Builds exactly NumberOfExercises sets, reading targetArray by index; targetArray always
        ' has at least that many entries because of the shortfall logic above.
        For i As Integer = 0 To NumberOfExercises - 1
            valueSet = New CircleDrillValueSet()

            'target
            valueSet.Target = targetArray.Item(i)

            'ring numbers -- there are always 10 numbers in the ring
            ringArray.Clear()
            ' Each ring gets ten numbers that are unique within that ring only; ringArray is
            ' cleared per exercise, so different rings may share values.
            For a As Integer = 0 To 9
                For counter As Integer = 0 To 100
                    ring = CDec(Utilities.GetDistributedRandomInteger(ringRangeLow, ringRangeHigh, _
                                                                        Distribution, ringRanges))
                    ring *= ringMultipliers(Utilities.GetRandomCounter100)
                    If IsDuplicate(ring, ringArray) = False Then Exit For
                Next
                ringArray.Add(ring)
            Next

            'store data
            valueSet.AddValues(ringArray)
            ValueSets.Add(valueSet)
        Next
    End Sub

    ''' <summary>
    ''' Compares with Decimal equality, so 2.0 and 2 count as the same value; a Nothing list is
    ''' treated as empty and gives False.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values As List(Of Decimal)) As Boolean
        'returns true if the new value already exists in the array

        If values Is Nothing = False Then
            For i As Integer = 0 To values.Count - 1
                If newValue = values.Item(i) Then
                    Return True
                End If
            Next
        End If

        Return False

    End Function

    ''' <summary>
    ''' Marks every set as division before calculating, since each set's solution depends on its
    ''' Operation.
    ''' </summary>
    Private Sub SetSolutions()

        For Each valueSet As CircleDrillValueSet In ValueSets
            valueSet.Operation = OperationEnumeration.Division
            valueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Replaces all items; ExerciseIndex is set to the value set's position, which keeps Items and
    ''' ValueSets aligned.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()

        'create exercises for sets
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise = New CircleDrillExercise(ValueSets(i), OperationEnumeration.Division)
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next

    End Sub

    Public Sub CreateStructure()

        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' The For Each casts each item to CircleDrillExercise, so Items must hold only circle-drill
    ''' exercises. Format and numbering are applied before CalculateDimensions, which sizes the
    ''' exercise using them.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As CircleDrillExercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Reorders the value sets by a scrambled index list, then rebuilds Items from them so exercise
    ''' indices follow the new order. For example, indices {2,0,1} put the old third set first.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim newValueSets = New TCollection(Of CircleDrillValueSet)
        Dim newExercises = New ItemCollection

        'copy value sets and exercises in scrambled order
        Dim indice As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(indice(i)).Clone, CircleDrillValueSet))
            newExercises.Add(CType(Items(indice(i)).Clone, Exercise))
        Next

        'clear everything
        ValueSets.Clear()
        Items.Clear()

        'copy the scrambled value sets and exercises back
        For Each valueSet As CircleDrillValueSet In newValueSets
            ' Clones again when copying back, so ValueSets ends up holding its own objects.
            ValueSets.Add(CType(valueSet.Clone, CircleDrillValueSet))
        Next

        CreateExercises()
        CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the element in this layout: the opening element, the General properties, the base
    ''' content, then a ValueSets wrapper holding each set's XML. ReadElement depends on that
    ''' wrapper name and namespace.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' start the base's xml element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' write the properties for this class and all its collections
        writer = WriteProperties(writer, Me, "General")

        ' write the base xml
        writer = MyBase.WriteElement(writer)

        ' output value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        ' Sets are written in list order, which is the order ReadElement adds them back.
        For Each valueSet As CircleDrillValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' close the base's xml element
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only settings, with no value sets, so options can be applied without carrying
    ''' generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' write the properties for this class and all its collections
        writer = WriteProperties(writer, Me, "General")

        ' write the base xml
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the General properties and the base content, then the first ValueSets element at or
    ''' below the current node. Each child element becomes one value set read from its own children.
    ''' Sets are appended without clearing ValueSets first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim valueSet As CircleDrillValueSet
        Dim valueSetIterator As XPathNodeIterator

        If iterator Is Nothing Then Exit Sub
        ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        ' get the value sets
        valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the found ValueSets element so its children can be selected.
        valueSetIterator.MoveNext()
        valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
        If valueSetIterator.Count > 0 Then
            Do While valueSetIterator.MoveNext
                valueSet = New CircleDrillValueSet
                ' get the valueset iterator
                iterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iterator)
                ' Operation is set on load so the set is ready for SetSolutions and for the
                ' exercises built in SetupAfterOpen.
                valueSet.Operation = OperationEnumeration.Division
                ValueSets.Add(valueSet)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns the exercise's own Edit result only for exercise items that are CircleDrillExercise;
    ''' a null item or any other item gives False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim exercise As CircleDrillExercise

        If item Is Nothing = False Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                exercise = TryCast(item, CircleDrillExercise)
                If exercise Is Nothing = False Then
                    Return exercise.Edit()
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' MemberwiseClone copies the _valueSets reference, so it is replaced with ValueSets.Clone
    ''' before the base finishes cloning the shared parts.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newEx As CircleDrillDivision
        newEx = CType(Me.MemberwiseClone, CircleDrillDivision)
        newEx._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of CircleDrillValueSet))
        newEx = CType(MyBase.Clone(newEx), CircleDrillDivision)
        Return newEx

    End Function

    ''' <summary>
    ''' Read only by GenerateNewData; toggling it does not change existing sets by itself.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property LockEdit() As Boolean
        Get
            Return _lockEdit
        End Get
        Set(value As Boolean)
            _lockEdit = value
        End Set
    End Property

    ''' <summary>
    ''' The validator limits each bound to -9999 to 9999 but does not order them; high and low are
    ''' reconciled in GenerateNewData.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property TargetRangeHigh() As Integer
        Get
            Return _targetRangeHigh
        End Get
        Set(value As Integer)
            _targetRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property TargetRangeLow() As Integer
        Get
            Return _targetRangeLow
        End Get
        Set(value As Integer)
            _targetRangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property TargetDistribution() As DistributionEnumeration
        Get
            Return _targetDistribution
        End Get
        Set(value As DistributionEnumeration)
            _targetDistribution = value
        End Set
    End Property

    ''' <summary>
    ''' Edited with the decimal-places editor and stored as text for AcquireDecimalMultipliers.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property TargetDecimals() As String
        Get
            Return _targetDecimals
        End Get
        Set(value As String)
            _targetDecimals = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' The validator limits the diameter to 100 to 700; a new value reaches the exercises only when
    ''' RefreshStructure runs.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)>
    Public Property CircleDrillDisplaySize As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(value As Integer)
            _circleDrillDisplaySize = value
        End Set
    End Property

End Class
End Namespace
