' Builds multiplication circle drills, where each exercise holds one target number and ten ring
' numbers, and solutions are computed with the multiplication operation. GenerateNewData fills
' ValueSets with random values. SetSolutions stamps each value set with the operation and
' calculates its answers. CreateExercises and CreateStructure then rebuild Items as one exercise
' per value set. ExerciseSetGenerate and SetupAfterOpen run these steps in that order, so any
' change to ValueSets needs CreateExercises afterwards to reach Items. Settings and value sets are
' written to and read from XML, and GetProperties shows the settings in a property grid.
Option Explicit On
Option Strict On
Option Infer Off

Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Namespace CircleDrills
''' <summary>
''' Math Resource Studio Circle Drill Exercise Set Classes
''' </summary>
Public Class CircleDrillMultiplication
    Inherits DocData.ExerciseSet

#Region "Class Attributes"

    ''' <summary>
    ''' One value set per exercise, each holding a target and ten ring numbers; Items is rebuilt
    ''' from this collection, and ReadElement appends to it.
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleDrillValueSet)

#End Region 'Class Attributes

#Region "Class Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' When set, GenerateNewData keeps the existing targets and only draws targets for exercises
    ''' beyond the current count; ring numbers are still redrawn.
    ''' </summary>
    Private _lockEdit As Boolean
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property LockEdit As Boolean
        Get
            Return _lockEdit
        End Get
        Set(value As Boolean)
            _lockEdit = value
        End Set
    End Property

    Private _targetRangeHigh As Integer = 10
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property TargetRangeHigh As Integer
        Get
            Return _targetRangeHigh
        End Get
        Set(value As Integer)
            _targetRangeHigh = value
        End Set
    End Property

    Private _targetRangeLow As Integer = 1
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property TargetRangeLow As Integer
        Get
            Return _targetRangeLow
        End Get
        Set(value As Integer)
            _targetRangeLow = value
        End Set
    End Property

    Private _targetDistribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property TargetDistribution As DistributionEnumeration
        Get
            Return _targetDistribution
        End Get
        Set(value As DistributionEnumeration)
            _targetDistribution = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal-place setting kept as a string and passed to AcquireDecimalMultipliers, which turns
    ''' it into the factors that scale each drawn target.
    ''' </summary>
    Private _targetDecimals As String = CStr(0)
    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property TargetDecimals As String
        Get
            Return _targetDecimals
        End Get
        Set(value As String)
            _targetDecimals = value
        End Set
    End Property

    Private _rangeHigh As Integer = 10
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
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
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    Private _decimals As String = CStr(0)
    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to each exercise in RefreshStructure; the grid validator limits it to 100 through
    ''' 700.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)>
    Public Property CircleDrillDisplaySize As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(value As Integer)
            _circleDrillDisplaySize = value
        End Set
    End Property

#End Region 'Class Properties

#Region "Class Methods"

    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' The grid appends each row under a parent enumerator, so group, subGroup and prop hold
        ' the current parent and the newly added row.
        Dim group As PropertyEnumerator = Nothing
        Dim subGroup As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        group = GetInitialProperties(propGrid)

        ' The Refresh tag differs from the ExerciseSetGenerate tag on the range rows, which
        ' suggests a size change only redraws while a range change regenerates values.
        subGroup = propGrid.AppendProperty(group, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
        subGroup.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        subGroup.Property.Tag = PropertyTagEnumeration.Refresh
        subGroup.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). " &
                                    "Valid values: 100 - 700."
        ' Uses the same bounds as the range validators, formatted with the current culture's group
        ' separators, for example "-9,999 to 9,999" in US English.
        Dim validRange As String = CInt(-9999).ToString("N0", Globalization.CultureInfo.CurrentCulture) _
                                   & " to " _
                                   & CInt(9999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        subGroup = propGrid.AppendSubCategory(group, 1, "Target Number")

        ' LockEdit gets no tag, so toggling it regenerates nothing by itself; it only changes what
        ' the next GenerateNewData keeps.
        prop = propGrid.AppendProperty(subGroup, 2, "Locked", Me, "LockEdit", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Comment = "Lock the target numbers at their current values. If locked, generating new values or changes to range or distribution " &
                                "will have no effect on the target numbers."

        prop = propGrid.AppendProperty(subGroup, 1, "Range High", Me, "TargetRangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & validRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subGroup, 1, "Range Low", Me, "TargetRangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & validRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subGroup, 3, "Distribution", Me, "TargetDistribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives the radio-button row one line of height per displayed choice, so every option is
        ' visible.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subGroup, 8001, "Decimals", Me, "TargetDecimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in the target number."

        subGroup = propGrid.AppendSubCategory(group, 1, "Ring Numbers")

        prop = propGrid.AppendProperty(subGroup, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range for the ring numbers. Valid range: " & validRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subGroup, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range for the ring numbers. Valid range: " & validRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subGroup, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether the ring numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subGroup, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in each ring number."

        ' GetInitialProperties opens the grid layout and GetFinalProperties closes it, so the rows
        ' for this set must be appended between these two calls.
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Defaults to two exercises and turns off the answer bank and duplicate warning; the
    ''' instruction text is editable later.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ElementName = "CircleDrills.CircleDrillMultiplication"
        Name = "Circle Drills Multiplication"
        NumberOfExercises = 2
        Instructions.Text = "Multiply."
        HasAnswerBank = False
        HasDuplicateWarning = False
    End Sub

    ''' <summary>
    ''' The order is required: solutions need filled value sets, exercises wrap the solved sets, and
    ''' structures need the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets come from ReadElement, so no data is generated here; RefreshStructure applies
    ''' fonts, colors and drill size before the base class uses the width.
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
    ''' Recomputes answers for the existing value sets without drawing new numbers or rebuilding the
    ''' exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim targetLow As Integer = TargetRangeLow
        Dim targetHigh As Integer = TargetRangeHigh
        Dim targetNumber As Decimal
        Dim targetValues As New List(Of Decimal)

        ' The low bound is passed through CheckMinValue against the high bound before the ranges
        ' used for distributed drawing are built.
        targetLow = Utilities.CheckMinValue(targetLow, targetHigh)
        Dim targetRanges As TCollection(Of MyMath.DigitRange) = Utilities.SetRanges(targetLow, targetHigh)

        ' Each drawn integer is scaled by one of these multipliers, picked with a random index
        ' from GetRandomCounter100.
        Dim targetMultiplier() As Decimal = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

        Dim ringLow As Integer = RangeLow
        Dim ringHigh As Integer = RangeHigh
        Dim ringNumber As Decimal
        Dim ringValues As New List(Of Decimal)

        ringLow = Utilities.CheckMinValue(ringLow, ringHigh)
        Dim ringRanges As TCollection(Of MyMath.DigitRange) = Utilities.SetRanges(ringLow, ringHigh)

        Dim multiplier() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        Dim numExercises As Integer
        ' For example, with NumberOfExercises 4 and two locked sets, two new targets are drawn
        ' after the two kept ones. With 1 exercise and three locked sets, none are drawn and only
        ' the first kept target is used below.
        If LockEdit Then
            numExercises = NumberOfExercises - ValueSets.Count
            If numExercises < 0 Then
                numExercises = 0
            End If

            For s As Integer = 0 To ValueSets.Count - 1
                targetValues.Add(ValueSets.Item(s).Target)
            Next
        Else
            numExercises = NumberOfExercises
        End If

        ' targetValues spans the whole set, so a target is redrawn while it matches any target
        ' already listed, including locked ones.
        For r As Integer = 0 To numExercises - 1
            Dim c As Integer
            c = 0
            Do
                targetNumber = CDec(Utilities.GetDistributedRandomInteger(targetLow, targetHigh, TargetDistribution, targetRanges))
                targetNumber *= targetMultiplier(Utilities.GetRandomCounter100)

                If Not IsDuplicate(targetNumber, targetValues) Then
                    Exit Do
                End If

                c += 1
                ' Stops after 101 draws that all matched, and the last value is kept even though
                ' it is a duplicate; this happens when the range holds fewer distinct values than
                ' needed.
                If c > 100 Then
                    Exit Do
                End If
            Loop

            targetValues.Add(targetNumber)
        Next

        ' The old sets are cleared only after their targets were copied into targetValues, which
        ' is what lets LockEdit keep them.
        ValueSets.Clear()
        DuplicateCount = 0

        Dim valueSet As CircleDrillValueSet
        ' Uses indices 0 to NumberOfExercises - 1 of targetValues, which has at least that many
        ' entries in both branches above.
        For e As Integer = 0 To NumberOfExercises - 1
            valueSet = New CircleDrillValueSet
            valueSet.Target = targetValues(e)

            ' Cleared for each exercise, so ring numbers are kept distinct only within one circle
            ' and may repeat between circles.
            ringValues.Clear()
            ' Each circle always gets ten ring numbers. With ring range 1 to 5 and no decimals,
            ' only five distinct values exist, so the remaining draws end as duplicates after the
            ' retry limit.
            For f As Integer = 0 To 9
                Dim i As Integer
                i = 0
                Do
                    ringNumber = CDec(Utilities.GetDistributedRandomInteger(ringLow, ringHigh, Distribution, ringRanges))
                    ringNumber *= multiplier(Utilities.GetRandomCounter100)

                    If Not IsDuplicate(ringNumber, ringValues) Then
                        Exit Do
                    End If

                    i += 1
                    If i > 100 Then
                        Exit Do
                    End If
                Loop

                ringValues.Add(ringNumber)
            Next
            valueSet.AddValues(ringValues)

            ValueSets.Add(valueSet)
        Next
    End Sub 'GenerateNewData

    ''' <summary>
    ''' Linear search with exact Decimal equality; a Nothing list counts as no duplicate. Decimal
    ''' equality ignores scale, so 2.0 matches 2.00.
    ''' </summary>
    Private Shared Function IsDuplicate(newValue As Decimal, values As List(Of Decimal)) As Boolean
        If values IsNot Nothing Then
            For x As Integer = 0 To values.Count - 1
                If (newValue = values(x)) Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    Private Sub SetSolutions()
        For Each valueSet As CircleDrillValueSet In ValueSets
            ' The operation is set again before every calculation, so sets read or cloned without
            ' it still get multiplication solutions.
            valueSet.Operation = OperationEnumeration.Multiplication
            valueSet.CalculateSolution()
        Next 'valueSet
    End Sub

    Public Sub CreateExercises()
        ' Exercises are rebuilt from scratch, and ExerciseIndex is each value set's position, so
        ' item order follows ValueSets order.
        Items.Clear()

        For e As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New CircleDrillExercise(ValueSets.Item(e), OperationEnumeration.Multiplication)
            exercise.ExerciseIndex = e
            Items.Add(exercise)
        Next 'e
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next 'exercise
    End Sub

    Public Sub RefreshStructure()
        ' For Each converts every item to CircleDrillExercise, so Items must hold only those, as
        ' CreateExercises builds it; any other item type throws an InvalidCastException.
        For Each exercise As CircleDrillExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()

        Next 'exercise
    End Sub

    Public Overrides Sub Shuffle()
        Dim tempVS As New TCollection(Of CircleDrillValueSet)
        Dim tempEI As New ItemCollection
        ' Reorders the value sets by a random permutation of their indices, then rebuilds Items
        ' from the new order; RefreshStructure is not called here.
        Dim scrambled As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For x As Integer = 0 To ValueSets.Count - 1
            tempVS.Add(CType(ValueSets.Item(scrambled.Item(x)).Clone, CircleDrillValueSet))
            tempEI.Add(CType(Items.Item(scrambled.Item(x)).Clone, Items.Exercise))
        Next 'x

        ValueSets.Clear()
        Items.Clear()

        For Each vs As CircleDrillValueSet In tempVS
            ValueSets.Add(CType(vs.Clone, CircleDrillValueSet))
        Next 'vs

        CreateExercises()
        CreateStructure()
    End Sub

    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Layout: the set element holds its General properties, then the base class content, then
        ' a ValueSets wrapper with one child per value set. ReadElement expects this layout.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = Global.ZallaLor.MathResourceStudio6.XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As CircleDrillValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next 'valueSet
        writer.WriteEndElement() 'ValueSets

        writer.WriteEndElement() 'element name

        Return writer
    End Function

    ''' <summary>
    ''' Writes only settings, without value sets, so ReadOptions can apply saved options without
    ''' replacing generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = Global.ZallaLor.MathResourceStudio6.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Reads in the same order WriteElement wrote: General properties first, then base
            ' content, then value sets.
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            ' Takes the first ValueSets descendant; each of its element children is one value set,
            ' whose own element children are handed to ReadXml.
            Dim valuesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valuesIterator.MoveNext()
            valuesIterator = valuesIterator.Current.SelectChildren(XPathNodeType.Element)

            If valuesIterator.Count > 0 Then
                Dim valueIterator As XPathNodeIterator
                Do While valuesIterator.MoveNext
                    ' Value sets are appended without clearing the collection, so loading into a
                    ' set that already has values would add to them.
                    Dim valueSet As New CircleDrillValueSet
                    valueIterator = valuesIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueIterator)
                    ' The operation is not read from XML; it is restored here, and SetSolutions
                    ' restores it again later.
                    valueSet.Operation = OperationEnumeration.Multiplication
                    ValueSets.Add(valueSet)
                Loop 'valueIterator
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            Global.ZallaLor.MathResourceStudio6.XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns the exercise's Edit result only for exercise items that are CircleDrillExercise;
    ''' every other item returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As CircleDrillExercise
                exercise = TryCast(item, CircleDrillExercise)

                If exercise IsNot Nothing Then
                    Return exercise.Edit
                End If
            End If
        End If

        Return False
    End Function

#Region "CLONING"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave the copy sharing _valueSets, so the next line gives it its
        ' own collection before the base class finishes cloning.
        Dim c As CircleDrillMultiplication = CType(MemberwiseClone(), CircleDrillMultiplication)

        c._valueSets = CType(ValueSets.Clone, TCollection(Of CircleDrillValueSet))

        c = CType(MyBase.Clone(c), CircleDrillMultiplication)

        Return c
    End Function
#End Region 'CLONING

#End Region 'Class Methods

End Class
End Namespace
