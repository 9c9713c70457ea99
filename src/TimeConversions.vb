' Generates, lays out, edits and saves a set of time-conversion exercises, such as turning a
' number of minutes into seconds. GenerateNewData fills ValueSets with random values, each paired
' with a randomly chosen unit pair from TimeConversionUnits. SetSolutions then computes each
' answer, and CreateExercises and CreateStructure turn value set i into exercise i in Items.
' RefreshStructure formats the exercises and gives them shared answer-line and maximum widths.
' Settings, value sets and unit pairs go to and from XML, and the settings appear as property-grid
' rows tagged ExerciseSetGenerate.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' ValueSets and Items are kept parallel: CreateExercises rebuilds Items from ValueSets, so the
''' item at position i comes from value set i and carries ExerciseIndex i.
''' </summary>
Public Class TimeConversions
    Inherits DocData.ExerciseSet

#Region "Properties"

    ''' <summary>
    ''' Holds one entry per exercise, with its starting value and unit-pair name. GenerateNewData
    ''' clears and refills it, and ReadElement appends to it.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of TimeConversionValueSet)
    ''' <summary>
    ''' Holds the unit pairs that exercises draw from. If it is empty at generation time it is
    ''' replaced by two default pairs, and EditElement1 replaces it with the selector dialog's
    ''' result.
    ''' </summary>
    Private _timeConversionUnits As New MyCollections.TCollection(Of TimeConversionUnit)
    Private _selectConversionPairs As String = String.Empty
    ''' <summary>
    ''' The default range of 10 to 99 bounds the random whole number, which is picked before the
    ''' decimal multiplier is applied.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    ''' <summary>
    ''' Stores the number of decimal places as a string, here "0", and passes it unchanged to
    ''' Utilities.AcquireDecimalMultipliers.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' Only NoRemainders changes the generated values, through GetNoRemainderValue. The setting is
    ''' also copied onto every value set before its solution is calculated.
    ''' </summary>
    Private _remainderOptions As TimeConversionRemaindersEnumeration = TimeConversionRemaindersEnumeration.Remainders

    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of TimeConversionValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public ReadOnly Property TimeConversionUnits As MyCollections.TCollection(Of TimeConversionUnit)
        Get
            Return _timeConversionUnits
        End Get
    End Property

    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property SelectConversionPairs As String
        Get
            Return _selectConversionPairs
        End Get
        Set(ByVal value As String)
            ' Discards the incoming value and stores an empty string, so this property never holds
            ' a selection. Its grid row in GetProperties only offers an edit button.
            value = String.Empty
            _selectConversionPairs = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)>
    Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)>
    Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(UITypeEditor))> _
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Remainders", "No Remainders", "Decimal Remainders")>
    Public Property RemainderOptions As TimeConversionRemaindersEnumeration
        Get
            Return _remainderOptions
        End Get
        Set(ByVal value As TimeConversionRemaindersEnumeration)
            _remainderOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's rows between the base class's initial and final rows, in the order the grid
    ''' shows them. Each row is tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim categoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        categoryEnum = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(categoryEnum, 12, "Select Time Conversions", Me, "SelectConversionPairs", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Selects the active time conversions. NOTE: If no conversions are selected, the activity will default to minutes to seconds."

        ' Formats both bounds with group separators for the current culture. For example, a
        ' culture that groups with commas gets "1 to 9,999,999", which matches the
        ' PropertyValidatorMinMax bounds on RangeHigh and RangeLow.
        Dim validRange As String = 1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 9999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(categoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(categoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(categoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed values so every radio button is visible:
        ' two rows here, for "Normal" and "Balanced".
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(categoryEnum, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."

        propEnum = propGrid.AppendProperty(categoryEnum, 3, "Remainder Options", Me, "RemainderOptions", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives three rows, one for each of the three RemainderOptions display values.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the remainder options when Decimals is set at 0."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Sets the XML element name, display name and default instructions, and turns on the answer
    ''' bank that EditItem keeps up to date.
    ''' </summary>
    Public Sub New()
        ElementName = "TimeConversions"
        Name = "Time Conversions"
        Instructions.Text = "Convert the given measures of time to alternate measures of time."
        HasAnswerBank = True
    End Sub

#Region "Element Methods"

    ''' <summary>
    ''' Runs a full regeneration in order: new random data, then solutions on those value sets, then
    ''' exercises built from the value sets, then their structure, then the base class's work.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already hold what ReadElement read, so no data is generated.
    ''' Exercises and structure are rebuilt from the stored sets, then formatted for display.
    ''' </summary>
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

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Builds NumberOfExercises value sets. Each row tries up to 21 unit-pair and value
    ''' combinations and keeps the first one not already present in ValueSets.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim newValueSet As TimeConversionValueSet
        Dim originalValue As Decimal
        Dim rangeLowLocal As Long = RangeLow
        Dim rangeHighLocal As Long = RangeHigh
        Dim unitPairIndex As Integer
        Dim unitPairName As String = String.Empty

        ' Assigns a new collection holding the two defaults rather than adding to the existing
        ' one.
        If TimeConversionUnits.Count = 0 Then _timeConversionUnits = GetDefaultUnitPairs()

        ' Row r reads indexes r through r+20 of this array, so the highest index read is
        ' NumberOfExercises+19. That is why NumberOfExercises + 20 entries are requested.
        ' Neighbouring rows share 20 of their candidate indexes.
        Dim indexArray As ArrayList = Utilities.GetRandomIndexArray(TimeConversionUnits.Count, NumberOfExercises + 20)
        rangeLowLocal = Utilities.CheckMinValue(rangeLowLocal, rangeHighLocal)
        Dim rangeCollection As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLowLocal, rangeHighLocal)
        ' The returned array is indexed below by Utilities.GetRandomCounter100, so each value gets
        ' a multiplier picked at random from it.
        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        ValueSets.Clear()
        ' Resetting the count means DuplicateCount covers only the rows of this run.
        DuplicateCount = 0
        For rowCount As Integer = 0 To NumberOfExercises - 1
            newValueSet = New TimeConversionValueSet
            ' Each attempt overwrites the same newValueSet object. The loop leaves early only when
            ' the combination is new.
            For i As Integer = 0 To 20
                unitPairIndex = CInt(indexArray(rowCount + i))
                unitPairName = TimeConversionUnits(unitPairIndex).Name
                ' Picks a whole number in the adjusted range, converts it to Decimal and then
                ' scales it by a randomly selected decimal multiplier.
                originalValue = New Decimal(Utilities.GetRandomLong(rangeLowLocal, rangeHighLocal, Distribution, rangeCollection))
                originalValue = Decimal.Multiply(originalValue, decimalMultipliers(Utilities.GetRandomCounter100))
                ' For example, with "Seconds to Minutes" a value of 150 becomes 120, so the answer
                ' is a whole 2 minutes.
                If RemainderOptions = TimeConversionRemaindersEnumeration.NoRemainders Then originalValue = GetNoRemainderValue(unitPairName, originalValue)

                newValueSet.OriginalValue = originalValue
                newValueSet.UnitPairName = unitPairName

                If Not IsDuplicate(newValueSet) Then Exit For

                ' After the 21st duplicate attempt the row is counted, and the duplicate value set
                ' is still added below.
                If i = 20 Then DuplicateCount += 1
            Next
            ValueSets.Add(newValueSet)
        Next

        ' ShowDuplicates is only ever set here, and only to True.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Compares against every set already added. The candidate is not yet in ValueSets, so it
    ''' cannot match itself. Both fields must match: 120 with "Minutes to Seconds" and 120 with
    ''' "Hours to Minutes" count as different.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As TimeConversionValueSet) As Boolean
        For count As Integer = 0 To ValueSets.Count - 1
            If ValueSets(count).OriginalValue = valueSet.OriginalValue AndAlso ValueSets(count).UnitPairName = valueSet.UnitPairName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Supplies the fallback pairs used when TimeConversionUnits is empty: "Minutes to Seconds" and
    ''' "Hours to Minutes".
    ''' </summary>
    Private Function GetDefaultUnitPairs() As TCollection(Of TimeConversionUnit)
        Dim result As New TCollection(Of TimeConversionUnit)
        Dim newPair As New TimeConversionUnit
        newPair.Name = "Minutes to Seconds"
        result.Add(newPair)
        newPair = New TimeConversionUnit
        newPair.Name = "Hours to Minutes"
        result.Add(newPair)
        Return result
    End Function

    ''' <summary>
    ''' Rounds the value down to a whole multiple of the number of source units in one target unit,
    ''' so the conversion leaves no remainder. A value below one unit is raised to exactly one unit.
    ''' For "Seconds to Minutes", 150 leaves remainder 30 and gives 120, while 45 gives 0 and so
    ''' becomes 60. Fractions are dropped too: 150.5 leaves 30.5 and gives 120.
    ''' </summary>
    Private Shared Function GetNoRemainderValue(ByVal unitName As String, ByVal value As Decimal) As Decimal
        Dim result As Decimal
        Dim remainder As Decimal
        Select Case unitName
            Case "Seconds to Minutes"
                remainder = Decimal.Remainder(value, 60)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 60
            Case "Seconds to Hours"
                remainder = Decimal.Remainder(value, 3600)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 3600
            Case "Seconds to Days"
                remainder = Decimal.Remainder(value, 86400)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 86400
            Case "Seconds to Weeks"
                remainder = Decimal.Remainder(value, 604800)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 604800
            ' The year factors assume a 365-day year (31536000 = 365 × 86400), and "Weeks to
            ' Years" uses 52 weeks.
            Case "Seconds to Years"
                remainder = Decimal.Remainder(value, 31536000)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 31536000

            Case "Minutes to Hours"
                remainder = Decimal.Remainder(value, 60)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 60
            Case "Minutes to Days"
                remainder = Decimal.Remainder(value, 1440)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 1440
            Case "Minutes to Weeks"
                remainder = Decimal.Remainder(value, 10080)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 10080
            Case "Minutes to Years"
                remainder = Decimal.Remainder(value, 525600)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 525600

            Case "Hours to Days"
                remainder = Decimal.Remainder(value, 24)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 24
            Case "Hours to Weeks"
                remainder = Decimal.Remainder(value, 168)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 168
            Case "Hours to Years"
                remainder = Decimal.Remainder(value, 8760)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 8760

            Case "Days to Weeks"
                remainder = Decimal.Remainder(value, 7)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 7
            Case "Days to Years"
                remainder = Decimal.Remainder(value, 365)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 365

            Case "Weeks to Years"
                remainder = Decimal.Remainder(value, 52)
                result = Decimal.Subtract(value, remainder)
                If result = 0 Then result = 52

            ' Any name not listed passes through unchanged, including conversions from a larger to
            ' a smaller unit such as "Minutes to Seconds".
            Case Else
                result = value
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Copies the current RemainderOptions onto each value set before calculating, so every
    ''' solution follows the present setting.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As TimeConversionValueSet In ValueSets
            valueSet.RemainderOptions = RemainderOptions
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Clears Items and creates one exercise per value set, numbering ExerciseIndex from 0 in
    ''' ValueSets order.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim exercise As TimeConversionExercise
        For i As Integer = 0 To ValueSets.Count - 1
            exercise = New TimeConversionExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Order matters here: text and numbering formats come first, then answer-line widths, then
    ''' each exercise's dimensions, and only then the shared maximum width, which is based on
    ''' OuterWidth.
    ''' </summary>
    Public Overloads Sub RefreshStructure()
        Dim exercise As TimeConversionExercise

        Dim maxWidth As Integer
        ' The loop variable is typed TimeConversionExercise, so every item must be of that type.
        ' CreateExercises only ever adds that type.
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each exercise In Items
            exercise.CalculateDimensions()
        Next

        ' Finds the widest OuterWidth, then gives it to every exercise. For example, widths of
        ' 120, 150 and 90 all get a MaxWidth of 150.
        For Each exercise In Items
            If maxWidth < exercise.OuterWidth Then maxWidth = exercise.OuterWidth
        Next
        For Each exercise In Items
            exercise.MaxWidth = maxWidth
        Next

    End Sub

    ''' <summary>
    ''' Measures every exercise's answer label and gives all answer lines the widest measurement, so
    ''' the lines line up. With no items the width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim maxLabelWidth As Integer
        Dim answerLabelWidth As Integer

        Dim exercise As Items.Exercise

        For Each exercise In Items
            answerLabelWidth = exercise.AcquireAnswerLabelWidth
            If answerLabelWidth > maxLabelWidth Then maxLabelWidth = answerLabelWidth
        Next

        For Each exercise In Items
            exercise.AnswerLineWidth = maxLabelWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    ''' <summary>
    ''' Reorders the value sets through a list of scrambled indexes, cloning each one as it is
    ''' copied. Items are then rebuilt from the reordered sets, so ExerciseIndex again runs 0, 1, 2
    ''' … in the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSets As New MyCollections.TCollection(Of TimeConversionValueSet)
        Dim tempItems As New Items.ItemCollection
        Dim indexArray As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For count As Integer = 0 To ValueSets.Count - 1
            tempValueSets.Add(CType(ValueSets(indexArray(count)).Clone, TimeConversionValueSet))
            tempItems.Add(CType(Items(indexArray(count)).Clone, Items.Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()
        For Each item As TimeConversionValueSet In tempValueSets
            ValueSets.Add(CType(item.Clone, TimeConversionValueSet))
        Next
        CreateExercises()
        CreateStructure()
    End Sub

    ''' <summary>
    ''' Writes the element start, the "General" properties, the base content, ValueSets and then
    ''' TimeConversionUnits. ReadElement reads them in the same sequence.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As TimeConversionValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets
        writer = TimeConversionUnits.WriteXml(writer, "TimeConversionUnits")

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes only settings and unit pairs, without value sets, so ReadOptions restores the
    ''' configuration but not the exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer = TimeConversionUnits.WriteXml(writer, "TimeConversionUnits")
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator Is Nothing Then Return
        XmlUtilities.ReadProperties(myIterator, Me, "General")
        MyBase.ReadElement(myIterator)
        Dim iter As XPathNodeIterator
        ' Finds the first ValueSets descendant. Each child element becomes one value set, read
        ' from that child's own elements. New sets are appended without clearing ValueSets first.
        Dim node As XPathNodeIterator = myIterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        node.MoveNext()
        node = node.Current.SelectChildren(XPathNodeType.Element)
        If node.Count > 0 Then
            Dim newValueSet As TimeConversionValueSet
            While node.MoveNext
                newValueSet = New TimeConversionValueSet
                iter = node.Current.SelectChildren(XPathNodeType.Element)
                newValueSet.ReadXml(iter)
                ValueSets.Add(newValueSet)
            End While
        End If

        ' Reads the unit pairs last, from the "TimeConversionUnits" element and its
        ' "TimeConversionUnit" children, matching the names WriteElement uses.
        TimeConversionUnits.ReadXml(myIterator, "TimeConversionUnits", "TimeConversionUnit")
    End Sub

    Public Overrides Sub ReadOptions(ByVal myIterator As XPathNodeIterator)
        If myIterator Is Nothing Then Return
        XmlUtilities.ReadProperties(myIterator, Me, "General")
        MyBase.ReadOptions(myIterator)
        TimeConversionUnits.ReadXml(myIterator, "TimeConversionUnits", "TimeConversionUnit")
    End Sub

#End Region

#Region "Item Methods"

    ''' <summary>
    ''' After a successful edit, replaces the answer-bank entry at the exercise's index with its
    ''' formatted solution, keeping the bank in step with the exercise. Returns False for Nothing,
    ''' for non-exercise items, for other exercise types and for a cancelled edit.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As TimeConversionExercise = TryCast(item, TimeConversionExercise)
            If exercise Is Nothing Then Return False
            If exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "Element1 Methods"

    ''' <summary>
    ''' When the dialog returns OK, replaces the unit-pair collection with the dialog's pairs and
    ''' regenerates the whole set. The Using block disposes the form on both return paths.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using frm As New TimeConversionSelector(TimeConversionUnits)
        Dim dg As DialogResult = frm.ShowDialog
        If dg = DialogResult.OK Then
            _timeConversionUnits = frm.TimeConversionPairs
            ExerciseSetGenerate()
            Return True
        End If
        Return False
        End Using
    End Function

#End Region

    ''' <summary>
    ''' MemberwiseClone copies field references, so _valueSets is replaced with a clone of its own.
    ''' _timeConversionUnits still refers to the same collection as the original. MyBase.Clone then
    ''' finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim result As TimeConversions = CType(Me.MemberwiseClone, TimeConversions)
        result._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of TimeConversionValueSet))
        result = CType(MyBase.Clone(result), TimeConversions)
        Return result
    End Function
#End Region

End Class
