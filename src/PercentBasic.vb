' Builds a worksheet of percent-of-a-number exercises by generating random number and percent
' pairs, storing them as PercentBasicValueSet objects in ValueSets, and turning each set into a
' PercentBasicExercise in the inherited Items collection. A full generate runs GenerateNewData,
' SetSolutions, SetHiddenValues, CreateExercises and CreateStructure in that order. Exercises must
' be rebuilt whenever ValueSets changes, because each exercise is built from the set at the same
' index. Options are edited in a property grid, where each one is tagged either to regenerate the
' data or only to reapply solutions and hidden values. Sets and options are saved to and read from
' XML along with the base class attributes.
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class PercentBasic
    Inherits ExerciseSet

#Region "Class Properties"

    ''' <summary>
    ''' Default hides the answer, so a new set asks for the result of each percent calculation.
    ''' </summary>
    Private _hiddenValue As PercentBasicHiddenValueType = PercentBasicHiddenValueType.Answer
    Private _hiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line
    ''' <summary>
    ''' One entry per exercise, in display order; CreateExercises pairs the set at index i with the
    ''' exercise whose ExerciseIndex is i.
    ''' </summary>
    Private _valueSets As New TCollection(Of PercentBasicValueSet)
    ''' <summary>
    ''' Raw percent list handed to Utilities.GetRandomIntegerArray during generation; the numeric
    ''' default is stored as its text form.
    ''' </summary>
    Private _percents As String = 10
    ''' <summary>
    ''' The default range of 1 to 999 is used when no range has been set; both ends are limited to 0
    ''' through 999999999 by the grid validators below.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

    Private _round As Boolean

    Private _currency As Boolean

    <Browsable(True)>
    <PropertyValueDisplayedAs("Percent", "Number", "Answer", "Random")>
    Public Property HiddenValue As PercentBasicHiddenValueType
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As PercentBasicHiddenValueType)
            _hiddenValue = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Line", "Box", "Blank")>
    Public Property HiddenValueStyle As HiddenValueDisplayStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As HiddenValueDisplayStyleEnumeration)
            _hiddenValueStyle = value
        End Set
    End Property

    Public ReadOnly Property ValueSets As TCollection(Of PercentBasicValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorPercent), GetType(Drawing.Design.UITypeEditor))>
    Public Property Percents As String
        Get
            Return _percents
        End Get
        Set(ByVal value As String)
            _percents = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Currency As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

#End Region

#Region "Property Grid"

    ''' <summary>
    ''' Each option is tagged by the work a change needs: ExerciseSetUpdate for HiddenValue,
    ''' HiddenValueStyle and Currency, which only SetSolutions and SetHiddenValues read, and
    ''' ExerciseSetGenerate for Percents, the range, Distribution and Round, which only
    ''' GenerateNewData reads.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim propEnum1 As PropertyEnumerator = Nothing
        Dim propEnum2 As PropertyEnumerator = Nothing
        Dim propEnum3 As PropertyEnumerator = Nothing
        propEnum1 = GetInitialProperties(propGrid)

        ' General
        propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Hidden Value", Me, "HiddenValue")
        propEnum2.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum2.Property.Comment = "Sets the hidden values in the questions."
        propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Hidden Value Style", Me, "HiddenValueStyle")
        propEnum2.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum2.Property.Comment = "Sets the display style of the hidden values."
        propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Percent", Me, "Percents")
        propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum2.Property.Comment = "Sets the percent values."

        'Generate Options
        Dim validValues As String = (0).ToString("N0",
            CultureInfo.CurrentCulture) & " to " & 999999999.
            ToString("N0", CultureInfo.CurrentCulture)

        ' The range text shows the validator bounds in the user's culture, for example "0 to
        ' 999,999,999" with comma group separators.
        propEnum2 = propGrid.AppendSubCategory(propEnum1, 1, "Numbers")
        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range High", Me, "RangeHigh")
        propEnum3.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range Low", Me, "RangeLow")
        propEnum3.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 3, "Distribution", Me, "Distribution")
        propEnum3.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum3.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is made one line tall per choice, so the two choices Normal and Balanced give a
        ' height of two.
        propEnum3.Property.HeightMultiplier = propEnum3.Property.Value.GetDisplayedValues.Length
        propEnum3.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 2, "Round", Me, "Round")
        propEnum3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum3.Property.Value.Look = New PropertyCheckboxLook
        propEnum3.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Currency
        propEnum3 = propGrid.AppendProperty(propEnum2, 6, "Currency", Me, "Currency")
        propEnum3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum3.Property.Value.Look = New PropertyCheckboxLook
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum3.Property.Comment = "Determines whether numbers are formatted as currency."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Subs and Functions"

    Sub New()

        ' HasAnswerBank is needed because EditItem writes edited solutions back into AnswerBank by
        ' exercise index.
        ElementName = "PercentBasic"
        Name = "Percent - Basic"
        Instructions.Text = "Calculate the given percent of each value."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Solutions are computed before hidden values are chosen, and exercises are built only after
    ''' both, so each new exercise sees a finished value set.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        SetHiddenValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No new data and no hidden value assignment happen here, so the value sets read from the file
    ''' are kept; only solutions, exercises and layout are rebuilt.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure() 'Set up the width of the exercises
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and RefreshStructure then reapplies this set's fonts, colors,
    ''' label widths and dimensions.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' ValueSets and Items are left in place; solutions, currency formatting and hidden values are
    ''' reapplied to the existing sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        SetHiddenValues()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim valueSet As PercentBasicValueSet

        Dim numericValue As Integer
        Dim debugTimer As Integer
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh
        Dim percent As Integer
        Dim duplicate As Boolean
        ' A pool of 200 percents built from the Percents text; each exercise picks one by the
        ' index from GetRandomCounter200.
        Dim percentArray() As Integer = Utilities.GetRandomIntegerArray(Percents, 200)

        lowValue = Utilities.CheckMinValue(lowValue, highValue)

        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(lowValue, highValue)

        ' Earlier sets are discarded, so the duplicate check below only compares pairs from this
        ' run.
        ValueSets.Clear()

        'Keep track of the number of repeats
        DuplicateCount = 0

        ' Exactly one set is added per exercise: either the first pair not used before, or the
        ' pair drawn on the 1001st try.
        For freq = 0 To NumberOfExercises - 1

            'This set prevents an infinite loop when trying to calculate possible duplicate sets.
            debugTimer = 0
            ' A pair counts as a duplicate only when both the number and the percent match an
            ' earlier set; the same number with a different percent is allowed.
            Do
                numericValue = Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                If Round Then numericValue = Utilities.RoundToHighestValue(numericValue)

                percent = percentArray(Utilities.GetRandomCounter200)

                'Check for a duplicate
                For cntr1 = 0 To freq - 1
                    ' The flag is reset on every mismatch and the scan stops at the first match,
                    ' so after the scan it is True only if some earlier set matched. With freq = 0
                    ' nothing is compared and the first pair is always accepted.
                    If numericValue = ValueSets(cntr1).NumericValue And percent = ValueSets(cntr1).Percent Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                'If the set isn't a duplicate, add it and exit the DO/LOOP. Otherwise, 
                'calculate a new random number
                If Not duplicate Then
                    valueSet = New PercentBasicValueSet
                    valueSet.NumericValue = numericValue
                    valueSet.Percent = percent
                    ValueSets.Add(valueSet)
                    Exit Do
                End If

                'If too many attempts were made to create unique sets DebugTimer will equal 1000
                'Add the duplicate valueSet and set ShowDuplicates equal to TRUE so the error message displays 
                'at the end of the generate process.

                If debugTimer = 1000 Then
                    valueSet = New PercentBasicValueSet
                    valueSet.NumericValue = numericValue
                    valueSet.Percent = percent
                    ValueSets.Add(valueSet)

                    'Keep track of the number of repeats
                    DuplicateCount += 1
                End If

                debugTimer += 1
            Loop Until debugTimer > 1000
        Next

        'If any duplicates occurred, set ShowDuplicates to TRUE so the error message appears during the 
        'generate process

        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Currency must be set before CalculateSolution so the solution is built with the current
    ''' formatting choice.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet In ValueSets
            valueSet.Currency = Currency
            valueSet.CalculateSolution()
            valueSet.HiddenValueStyle = HiddenValueStyle
        Next
    End Sub

    ''' <summary>
    ''' Random gives each set its own value 0, 1 or 2 from MyRandom; SetHiddenValueLabelWidths reads
    ''' these as percent, number and answer.
    ''' </summary>
    Private Sub SetHiddenValues()
        For Each valueSet In ValueSets
            If HiddenValue = PercentBasicHiddenValueType.Random Then
                valueSet.HiddenValue = MyRandom.Next(3)
            Else
                valueSet.HiddenValue = HiddenValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' The old exercises are dropped and rebuilt from ValueSets, so ExerciseIndex always matches
    ''' the set's position in the collection.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exercise As PercentBasicExercise

        'Clear the Items in the book
        Items.Clear()

        'Add the exercises
        For freq = 0 To ValueSets.Count - 1
            exercise = New PercentBasicExercise(ValueSets.Item(freq))
            exercise.ExerciseIndex = freq
            Items.Add(exercise)
        Next

    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' The order matters: fonts and the currency alignment are applied first so label widths can be
    ''' measured, and dimensions are calculated last from the final widths and answer line options.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As PercentBasicExercise
        Dim fact As Integer = AcquireCurrencyAlignmentFactor()

        For Each exercise In Items
            exercise.CurrencyAlignmentFactor = fact
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetHiddenValueLabelWidths()

        For Each exercise In Items
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

        'Refresh the exercise dimensions
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' The hidden labels line up across the sheet because each exercise's hidden label is widened
    ''' to the widest label of that kind in any exercise. For example, with percent labels of 30, 45
    ''' and 38, every exercise hiding its percent gets width 45.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()
        Dim width_Percent As Integer
        Dim width_Number As Integer
        Dim width_Answer As Integer
        Dim currentWidth As Integer
        Dim exercise As PercentBasicExercise

        'Set the matching hidden label widths
        For Each exercise In Items
            currentWidth = exercise.PercentLabelWidth
            If currentWidth > width_Percent Then width_Percent = currentWidth

            currentWidth = exercise.NumberLabelWidth
            If currentWidth > width_Number Then width_Number = currentWidth

            currentWidth = exercise.AcquireAnswerLabelWidth
            If currentWidth > width_Answer Then width_Answer = currentWidth
        Next

        For Each exercise In Items
            ' Only the hidden label is widened; the visible labels keep their own widths.
            Select Case exercise.AcquireHiddenValue
                Case 0 : exercise.SetPercentLabelWidth(width_Percent)
                Case 1 : exercise.SetNumberLabelWidth(width_Number)
                Case 2 : exercise.SetAnswerLabelWidth(width_Answer)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The sets are put in a random order and the exercises are then rebuilt from them, so each
    ''' exercise index follows the new order of its set.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempVS As New TCollection(Of PercentBasicValueSet)
        Dim tempEX As New ItemCollection
        Dim scrambled As TCollection(Of Integer)

        '1. Set up the temporary values
        scrambled = Utilities.GetScrambledIntegers(ValueSets.Count)

        '2. Copy the sets and exercises into the temp collection
        For cntr = 0 To ValueSets.Count - 1
            ' scrambled holds a random order of the indexes 0 to Count - 1, so each set is copied
            ' exactly once.
            tempVS.Add(ValueSets(scrambled(cntr)).Clone)
            tempEX.Add(Items(scrambled(cntr)).Clone)
        Next

        '3. Clear the lists and copy back into primary values
        ValueSets.Clear()
        ' Items is cleared here, and CreateExercises below fills it again from the reordered
        ' ValueSets.
        Items.Clear()
        For Each [set] As PercentBasicValueSet In tempVS
            ValueSets.Add([set].Clone)
        Next

        CreateExercises()
        CreateStructure()
    End Sub

    ''' <summary>
    ''' The element holds the General properties, then the base exercise attributes, then a
    ''' ValueSets child with one entry per set in display order. ReadElement reads these same
    ''' sections back.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        '1. Initialize the element start
        writer.WriteStartElement(ElementName, "http://www.zallalor.example")

        '2. Write child nodes

        ':: General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ':: Exercise Attributes
        writer = MyBase.WriteElement(writer)

        ':: Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.example")
        ' Each set writes its own XML and returns the writer, which is passed on to the next set.
        For Each valueSet As PercentBasicValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        '3. Close out the node
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Only the options are written, with no value sets, so this output can restore settings
    ''' without any generated data.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        ':: General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ':: Exercise Attributes
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A missing iterator leaves the set unchanged instead of raising an error, unlike the writers,
    ''' which throw on a null writer.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ':: General
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ':: Exercise Attributes
        MyBase.ReadElement(iterator)

        ':: Value Sets
        Dim child1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.example", True)
        Dim child2 As XPathNodeIterator
        Dim set1 As PercentBasicValueSet
        child1.MoveNext()
        child1 = child1.Current.SelectChildren(XPathNodeType.Element)
        If child1.Count > 0 Then
            Do While child1.MoveNext()
                set1 = New PercentBasicValueSet
                ' ReadXml gets the set element's own children, so it reads the value fields and
                ' not the wrapper element.
                child2 = child1.Current.SelectChildren(XPathNodeType.Element)
                set1.ReadXml(child2)
                ' Sets are appended in file order, which keeps the saved order of the exercises.
                ValueSets.Add(set1)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ':: General
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ':: Exercise Attributes
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is a PercentBasicExercise whose Edit returns True. In that
    ''' case the answer bank entry at its index is replaced with the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item Is Nothing Then Return False
        Dim tempItem As PercentBasicExercise

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            tempItem = TryCast(item, PercentBasicExercise)
            If Not tempItem Is Nothing Then
                If tempItem.Edit = True Then
                    AnswerBank.ChangeAnswerBank(tempItem.ExerciseIndex, tempItem.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone leaves the copy pointing at the same ValueSets collection. That reference is
    ''' replaced with the result of ValueSets.Clone before the base class finishes its part of the
    ''' copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As PercentBasic = DirectCast(MyBase.MemberwiseClone(), PercentBasic)
        copy._valueSets = CType(ValueSets.Clone(), TCollection(Of PercentBasicValueSet))
        copy = DirectCast(MyBase.Clone(copy), PercentBasic)
        Return copy
    End Function

#End Region

End Class
