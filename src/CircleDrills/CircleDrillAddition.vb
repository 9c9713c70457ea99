' Generates and manages a set of circle-drill addition exercises, each with one target number and
' ten ring numbers drawn from separate, user-set ranges, distributions and decimal places.
' ExerciseSetGenerate runs the pipeline: GenerateNewData fills ValueSets, SetSolutions marks each
' set as addition and computes its answers, CreateExercises wraps each set in a
' CircleDrillExercise, and CreateStructure builds the layout. ValueSets is the shared state the
' other steps read, so the exercise items must be rebuilt whenever it changes, as Shuffle and
' SetupAfterOpen do. GetProperties exposes the settings in a property grid, and the XML methods
' save and restore the settings and value sets.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills
    ''' <summary>
    ''' Exercise set in which each drill pairs a target number with ten ring numbers and is solved
    ''' by addition.
    ''' </summary>
    Public Class CircleDrillAddition
        Inherits ExerciseSet

#Region "Fields"
        ''' <summary>
        ''' One value set per drill, in exercise order; CreateExercises builds one exercise from
        ''' each entry by index.
        ''' </summary>
        Private _valueSets As New TCollection(Of CircleDrillValueSet)

        ''' <summary>
        ''' When set, existing target numbers are kept on regeneration and only the missing ones are
        ''' drawn; ring numbers are still redrawn.
        ''' </summary>
        Private _lockEdit As Boolean
        ''' <summary>
        ''' Target settings (this block) and ring settings (the next block) are independent, so the
        ''' two kinds of number can use different ranges.
        ''' </summary>
        Private _targetRangeHigh As Integer = 10
        Private _targetRangeLow As Integer = 1
        Private _targetDistribution As DistributionEnumeration = DistributionEnumeration.Balanced
        Private _targetDecimals As String = 0

        Private _rangeHigh As Integer = 10
        Private _rangeLow As Integer = 1
        Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
        Private _decimals As String = 0

        ''' <summary>
        ''' Drill diameter in hundredths of an inch, limited to 100–700 by the validator on its
        ''' property.
        ''' </summary>
        Private _circleDrillDisplaySize As Integer = 300
#End Region		'Fields

#Region "Properties"

        Public ReadOnly Property ValueSets As TCollection(Of CircleDrillValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True)> _
        <PropertyValueDisplayedAs("", "")> _
        Public Property LockEdit As Boolean
            Get
                Return _lockEdit
            End Get
            Set(value As Boolean)
                _lockEdit = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        Public Property TargetRangeHigh As Integer
            Get
                Return _targetRangeHigh
            End Get
            Set(value As Integer)
                _targetRangeHigh = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        Public Property TargetRangeLow As Integer
            Get
                Return _targetRangeLow
            End Get
            Set(value As Integer)
                _targetRangeLow = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValueDisplayedAs("Normal", "Balanced")> _
        Public Property TargetDistribution As DistributionEnumeration
            Get
                Return _targetDistribution
            End Get
            Set(value As DistributionEnumeration)
                _targetDistribution = value
            End Set
        End Property

        <Browsable(True)> _
        <TypeConverter(GetType(ConverterGeneric))> _
        <Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property TargetDecimals As String
            Get
                Return _targetDecimals
            End Get
            Set(value As String)
                _targetDecimals = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get
            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get
            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValueDisplayedAs("Normal", "Balanced")> _
        Public Property Distribution As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(value As DistributionEnumeration)
                _distribution = value
            End Set
        End Property

        <Browsable(True)> _
        <TypeConverter(GetType(ConverterGeneric))> _
        <Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Decimals As String
            Get
                Return _decimals
            End Get
            Set(value As String)
                _decimals = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)> _
        Public Property CircleDrillDisplaySize As Integer
            Get
                Return _circleDrillDisplaySize
            End Get
            Set(value As Integer)
                _circleDrillDisplaySize = value
            End Set
        End Property
#End Region		'Properties

#Region "Methods"

        ''' <summary>
        ''' Builds the grid with the drill diameter first, then a "Target Number" subcategory and a
        ''' "Ring Numbers" subcategory, each listing range, distribution and decimals.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim propEnum As PropertyEnumerator = Nothing
            Dim subPropEnum As PropertyEnumerator = Nothing
            Dim proProp As PropertyEnumerator = Nothing

            propEnum = GetInitialProperties(propGrid)

            ' Formatted with the current culture, so an en-US user sees "-9,999 to 9,999", which
            ' matches the min/max validators on the range properties.
            Dim rangeMessage As String = (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)

            subPropEnum = propGrid.AppendProperty(propEnum, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
            subPropEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' The diameter is tagged Refresh, while the value-range settings below are tagged
            ' ExerciseSetGenerate, so only the number settings are marked for regeneration.
            subPropEnum.Property.Tag = PropertyTagEnumeration.Refresh
            subPropEnum.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

            subPropEnum = propGrid.AppendSubCategory(propEnum, 1, "Target Number")
            proProp = propGrid.AppendProperty(subPropEnum, 2, "Locked", Me, "LockEdit", "")
            proProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            proProp.Property.Value.Look = New PropertyCheckboxLook()
            proProp.Property.Comment = "Lock the target numbers at their current values. If locked, generating new values or changes to range or distribution will have no effect on the target numbers."

            proProp = propGrid.AppendProperty(subPropEnum, 1, "Range High", Me, "TargetRangeHigh", "")
            proProp.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & rangeMessage
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            proProp = propGrid.AppendProperty(subPropEnum, 1, "Range Low", Me, "TargetRangeLow", "")
            proProp.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & rangeMessage
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            proProp = propGrid.AppendProperty(subPropEnum, 3, "Distribution", Me, "TargetDistribution", "")
            proProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            proProp.Property.Value.Look = New PropertyRadioButtonLook()
            ' Grows the row to one line per displayed option so that every radio button is
            ' visible.
            proProp.Property.HeightMultiplier = proProp.Property.Value.GetDisplayedValues().Length
            proProp.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            proProp = propGrid.AppendProperty(subPropEnum, 8001, "Decimals", Me, "TargetDecimals", "")
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            proProp.Property.Comment = "Sets the number of decimal places in the target number."

            subPropEnum = propGrid.AppendSubCategory(propEnum, 1, "Ring Numbers")
            proProp = propGrid.AppendProperty(subPropEnum, 1, "Range High", Me, "RangeHigh", "")
            proProp.Property.Comment = "Sets the high end of the value range. Valid range: " & rangeMessage
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            proProp = propGrid.AppendProperty(subPropEnum, 1, "Range Low", Me, "RangeLow", "")
            proProp.Property.Comment = "Sets the low end of the value range. Valid range: " & rangeMessage
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            proProp = propGrid.AppendProperty(subPropEnum, 3, "Distribution", Me, "Distribution", "")
            proProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            proProp.Property.Value.Look = New PropertyRadioButtonLook()
            proProp.Property.HeightMultiplier = proProp.Property.Value.GetDisplayedValues().Length
            proProp.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            proProp = propGrid.AppendProperty(subPropEnum, 8001, "Decimals", Me, "Decimals", "")
            proProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            proProp.Property.Comment = "Sets the number of decimal places in each number."

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' ElementName becomes the XML element name written by WriteElement; the other settings are
        ''' defaults for a new set of two drills.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ElementName = "CircleDrills.CircleDrillAddition"

            Name = "Circle Drills Addition"
            NumberOfExercises = 2
            Instructions.Text = "Add."
            HasAnswerBank = False
            HasDuplicateWarning = False

        End Sub

        ''' <summary>
        ''' Order matters: solutions need the new values, exercises wrap the solved sets, and
        ''' structure is built from the exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' Values were already loaded by ReadElement, so no new data is generated; the solutions,
        ''' exercises and layout are rebuilt from the loaded sets, and formatting is then applied.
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
        ''' Recomputes solutions only, leaving the existing values and exercise items in place.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()

            SetSolutions()

            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Draws targets first into one list, then builds a fresh value set per exercise with ten
        ''' ring numbers that are kept distinct within each drill when possible.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim valueSet As CircleDrillValueSet

            'Target Number
            Dim targetLow As Integer = TargetRangeLow
            Dim targetHigh As Integer = TargetRangeHigh

            Dim value As Decimal
            Dim values As New List(Of Decimal)

            ' The low bound goes through CheckMinValue against the high bound before it is used
            ' for the ranges and draws.
            targetLow = Utilities.CheckMinValue(targetLow, targetHigh)

            'Set Ranges
            Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(targetLow, targetHigh)

            'Precalculate decimal multipliers
            Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

            Dim ringValues As New List(Of Decimal)

            'Ring Numbers
            Dim ringLow As Integer = RangeLow
            Dim ringHigh As Integer = RangeHigh

            Dim value1 As Decimal
            Dim ringValues1 As New List(Of Decimal)

            ringLow = Utilities.CheckMinValue(ringLow, ringHigh)

            'Set Ranges
            Dim digitRanges1 As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(ringLow, ringHigh)

            'Precalculate decimal multipliers
            Dim decimalMultipliers1() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)


            Dim itemCount As Integer
            Dim i As Integer
            Dim j As Integer

            'set item count
            If LockEdit = False Then

                ' Unlocked: every target is drawn anew.
                itemCount = NumberOfExercises

            Else

                ' Locked: only the shortfall is drawn. For example, 5 exercises with 3 stored sets
                ' draws 2 new targets after the 3 kept ones; with 6 stored sets it clamps to 0.
                itemCount = NumberOfExercises - ValueSets.Count

                If itemCount < 0 Then
                    itemCount = 0
                End If

                'load locked values
                For i = 0 To ValueSets.Count - 1
                    ' Kept targets go first, so they stay at the same exercise positions and new
                    ' draws are checked against them for duplicates.
                    values.Add(ValueSets.Item(i).Target)
                Next i
            End If

            'Generate Values
            Dim duplicateTries As Integer
            Dim ringDuplicateTries As Integer

            For i = 0 To itemCount - 1
                ' The retry counter resets for each target, so each target gets up to 101 draws.
                duplicateTries = 0

                Do
                    'generate random integer
                    value = Utilities.GetDistributedRandomInteger(targetLow, targetHigh, TargetDistribution, digitRanges)

                    'adjust for decimal
                    value *= decimalMultipliers(Utilities.GetRandomCounter100)

                    If IsDuplicate(value, values) = False Then
                        Exit Do
                    Else
                        duplicateTries += 1
                    End If

                Loop Until duplicateTries > 100

                values.Add(value)

            Next i

            ' Old sets are discarded only after the locked targets have been copied into values
            ' above.
            ValueSets.Clear()
            DuplicateCount = 0

            ' Uses values(i) for each exercise; when more sets were locked than exercises exist,
            ' only the first NumberOfExercises targets are used.
            For i = 0 To NumberOfExercises - 1

                valueSet = New CircleDrillValueSet()

                valueSet.Target = values(i)

                ' Duplicates are checked only within one drill's ring, so the same ring number may
                ' appear in different drills.
                ringValues1.Clear()          'ring values 


                ' Ten ring numbers per drill.
                For j = 0 To 9

                    ringDuplicateTries = 0

                    'ring
                    Do
                        'generate random integer
                        value1 = Utilities.GetDistributedRandomInteger(ringLow, ringHigh, Distribution, digitRanges1)

                        'adjust for decimal
                        value1 *= decimalMultipliers1(Utilities.GetRandomCounter100)

                        If IsDuplicate(value1, ringValues1) = False Then
                            Exit Do
                        Else
                            ringDuplicateTries += 1
                        End If

                    Loop Until ringDuplicateTries > 100

                    ringValues1.Add(value1)

                Next j

                valueSet.AddValues(ringValues1)

                ValueSets.Add(valueSet)
            Next i

        End Sub


        ''' <summary>
        ''' Exact Decimal comparison by linear scan; a Nothing list counts as no duplicates.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values As List(Of Decimal)) As Boolean

            If values IsNot Nothing Then
                For i As Integer = 0 To values.Count - 1
                    If newValue = values(i) Then
                        Return True
                    End If
                Next i
            End If
            Return False
        End Function

        ''' <summary>
        ''' Forces the addition operation on each set before computing, so loaded or cloned sets are
        ''' always solved as addition.
        ''' </summary>
        Private Sub SetSolutions()

            For Each drillValueSet As CircleDrillValueSet In ValueSets
                drillValueSet.Operation = OperationEnumeration.Addition
                drillValueSet.CalculateSolution()
            Next drillValueSet

        End Sub

        ''' <summary>
        ''' Rebuilds the items from scratch, one exercise per value set, with ExerciseIndex matching
        ''' the set's position.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()

            'create all Ex
            Dim i As Integer
            Dim circleDrill As CircleDrillExercise

            For i = 0 To ValueSets.Count - 1

                circleDrill = New CircleDrillExercise(ValueSets.Item(i), 0)
                circleDrill.ExerciseIndex = i
                Items.Add(circleDrill)

            Next i

        End Sub

        Public Sub CreateStructure()

            Dim item As Exercise
            For Each item In Me.Items
                item.CreateStructure()
            Next item

        End Sub

        ''' <summary>
        ''' Casts each item to CircleDrillExercise; CreateExercises adds only that type. Dimensions
        ''' are calculated last so they use the font and diameter just applied.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each circleDrill As CircleDrillExercise In Me.Items
                circleDrill.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
                circleDrill.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                circleDrill.CalculateDimensions()
            Next circleDrill
        End Sub

        ''' <summary>
        ''' Reorders the value sets by a random permutation of their indexes, then rebuilds the
        ''' exercises from the new order, so exercise indexes follow the shuffled positions.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim localValueSets As New TCollection(Of CircleDrillValueSet)
            Dim localItems As New ItemCollection

            Dim scrambleIndexes As TCollection(Of Integer)
            scrambleIndexes = Utilities.GetScrambledIntegers(ValueSets.Count)

            Dim i As Integer
            For i = 0 To ValueSets.Count - 1
                ' Clones are taken before the collections are cleared, because clearing would
                ' otherwise remove the sources being read.
                localValueSets.Add(CType(ValueSets.Item(scrambleIndexes(i)).Clone, CircleDrillValueSet))
                localItems.Add(DirectCast(Items(scrambleIndexes(i)).Clone, Exercise))
            Next

            'clear valueSets and items, then repopulate with new scrambled items
            ValueSets.Clear()
            Items.Clear()

            For Each drillValueSet As CircleDrillValueSet In localValueSets
                ValueSets.Add(CType(drillValueSet.Clone, CircleDrillValueSet))
            Next drillValueSet

            CreateExercises()
            CreateStructure()

        End Sub

        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            ' Layout: general properties, then the base class's content, then a ValueSets element
            ' holding one child per set; ReadElement expects this order.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As CircleDrillValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next valueSet

            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer

        End Function

        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            ' Writes settings only, without value sets, unlike WriteElement.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Mirrors WriteElement: properties, base content, then each child element of the first
        ''' ValueSets descendant is read as one value set.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                Dim localIterator As XPathNodeIterator

                XmlUtilities.ReadProperties(iterator, Me, "General")

                MyBase.ReadElement(iterator)

                'get valueSets
                localIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                localIterator.MoveNext()
                localIterator = localIterator.Current.SelectChildren(XPathNodeType.Element)

                ' When ValueSets has no children, nothing is added and the collection keeps its
                ' current contents.
                If localIterator.Count > 0 Then

                    While localIterator.MoveNext
                        Dim grandIterator As XPathNodeIterator
                        Dim valueSet As New CircleDrillValueSet
                        ' The set's own child elements are passed to ReadXml, one level below the
                        ' set element.
                        grandIterator = localIterator.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(grandIterator)
                        ' Operation is fixed to addition here as well, since this class always
                        ' solves by addition.
                        valueSet.Operation = OperationEnumeration.Addition
                        ValueSets.Add(valueSet)
                    End While

                End If
            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Returns False for Nothing, for non-exercise items, and for exercises that are not circle
        ''' drills; otherwise the drill's own Edit decides the result.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            Dim drillExercise As CircleDrillExercise

            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    drillExercise = TryCast(item, CircleDrillExercise)
                    If drillExercise IsNot Nothing Then
                        Return drillExercise.Edit()
                    End If
                End If
            End If

            Return False

        End Function

        Public Overrides Function Clone() As Object

            ' MemberwiseClone leaves the copy sharing this instance's value-set collection, so the
            ' next line gives it its own cloned collection.
            Dim newCircleDrill As CircleDrillAddition = CType(MemberwiseClone(), CircleDrillAddition)          'shallow copy

            newCircleDrill._valueSets = CType(ValueSets.Clone(), TCollection(Of CircleDrillValueSet))          'deep copy

            ' The copy is then passed to the one-argument Clone overload, and that result is
            ' returned.
            newCircleDrill = CType(Me.Clone(newCircleDrill), CircleDrillAddition)                                     'deep copy

            Return newCircleDrill

        End Function

#End Region		'Methods

    End Class
End Namespace
