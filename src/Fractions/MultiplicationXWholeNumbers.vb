' Builds, stores, lays out and serializes a set of multiplication exercises, each pairing a proper
' fraction with a whole number. ExerciseSetGenerate runs the pipeline: GenerateNewData fills
' ValueSets with random pairs, UpdateValueSets computes each solution, CreateExercises makes one
' exercise per value set, and CreateStructure asks each exercise to build its layout.
' RefreshStructure then applies fonts and one shared answer line width. ValueSets and Items stay
' parallel by index, and Shuffle, EditItem and the answer bank rely on that through ExerciseIndex.
' WriteElement and ReadElement save and restore the settings and value sets as XML, and
' SetupAfterOpen rebuilds the exercises from what was read.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Items

Namespace Fractions
Public Class MultiplicationXWholeNumbers : Inherits DocData.ExerciseSet
    ''' <summary>
    ''' Generated problems; after CreateExercises, entry i backs Items(i) and that exercise's
    ''' ExerciseIndex is i.
    ''' </summary>
    Private _valueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
    Private _task As MultiplicationTaskEnumeration = MultiplicationTaskEnumeration.FractionsOfWholeNumbers
    ''' <summary>
    ''' Pipe-separated candidate denominators, parsed by Utilities.GetRandomIntegerArray in
    ''' GenerateNewData.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    ''' <summary>
    ''' Inclusive upper bound for the whole number; GenerateNewData samples with RangeHigh + 1 as
    ''' the exclusive limit.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Read as bit flags by GetSelectedRoundingArray: 1 = tens, 2 = hundreds, 4 = thousands, 8 =
    ''' ten thousands, so any value from 0 to 15 is a combination.
    ''' </summary>
    Private _rounding As RoundingEnumerations
    ''' <summary>
    ''' When set, each whole number is cut down to a multiple of the chosen denominator, which can
    ''' undo rounding.
    ''' </summary>
    Private _noRemainders As Boolean

    Public ReadOnly Property ValueSets() As TCollection(Of MultiplicationXWholeNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Fractions of Whole Numbers", "Whole Numbers by Fractions", "Mixed"})> _
    Public Property Task() As MultiplicationTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As MultiplicationTaskEnumeration)
            _task = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Tens (10)", "Hundreds (100)", "Thousands (1000)", "Ten Thousands (10000)"})> _
    Public Property Rounding() As RoundingEnumerations
        Get
            Return _rounding
        End Get
        Set(ByVal value As RoundingEnumerations)
            _rounding = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property NoRemainders() As Boolean
        Get
            Return _noRemainders
        End Get
        Set(ByVal value As Boolean)
            _noRemainders = value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim subCatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        catEnum = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(catEnum, 3, "Task", Me, "Task", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One height unit per displayed choice, so each radio button gets its own row.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the task for this activity."

        propEnum = propGrid.AppendProperty(catEnum, 1, "Denominators", Me, "Denominators", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."

        ' Uses the same 1 and 99999 bounds as the range validators, formatted with the current
        ' culture's group separators, e.g. "1 to 99,999" in en-US.
        Dim validationString = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        subCatEnum = propGrid.AppendSubCategory(catEnum, 1, "Cardinal Numbers")

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validationString
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validationString
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Shown as a checkbox list, so several places can be ticked at once and stored as combined
        ' flags in Rounding.
        propEnum = propGrid.AppendProperty(subCatEnum, 2, "Round To", Me, "Rounding", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Selects the place value to round the whole numbers to. NOTE: If No Remainders is selected rounding will be overridden by the no remainders parameter where conflicts exist."

        propEnum = propGrid.AppendProperty(catEnum, 2, "No Remainders", Me, "NoRemainders", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Ensures no fractional remainders in answers. NOTE: If selected, the no remainders parameter will override any rounding selections where conflicts exist."

        ' Class-specific entries sit between the base class's initial and final property groups.
        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        MyBase.New()
        ' ElementName becomes the root element name written by WriteElement.
        Me.ElementName = "Fractions.MultiplicationXWholeNumbers"
        Me.Name = "Multiplication with Whole Numbers"
        Me.Instructions.Text = "Multiply."
        Me.HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' The order matters: values first, then solutions, then exercises built from those value sets,
    ''' then their layout, before the base class finishes.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Recomputes solutions for the existing value sets without drawing new random data.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets come from ReadElement, so exercises and their layout are rebuilt
    ''' from them here.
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

    Public Overrides Sub GenerateNewData()
        Dim myValueSet As MultiplicationXWholeNumbersValueSet
        Dim denominatorArray() As Integer
        Dim arrayRounding As ArrayList = New ArrayList
        Dim selectedDenominator As Integer
        Dim selectedNominator As Integer
        Dim selectedWholeNumber As Integer
        Dim rndBase As Integer
        Dim fraX As Fraction
        Dim fraY As Fraction
        Dim denominator As Integer
        Dim nominator As Integer
        Dim wholeNumber As Integer

        arrayRounding = GetSelectedRoundingArray()
        ' A 200-entry array drawn from the denominator list; GetRandomCounter200 supplies an index
        ' into it for each attempt.
        denominatorArray = Utilities.GetRandomIntegerArray(Denominators, 200)

        Dim upperLimit, lowerLimit As Integer
        lowerLimit = RangeLow
        upperLimit = RangeHigh
        lowerLimit = Utilities.CheckMinValue(lowerLimit, upperLimit)

        ValueSets.Clear()
        DuplicateCount = 0

        Dim i1, i2 As Integer
        Dim duplicateFound As Boolean
        ' Each exercise gets up to 1001 attempts (i2 from 0 to 1000) to find a pair not already
        ' generated; on the last attempt a duplicate is kept.
        For i1 = 0 To NumberOfExercises - 1

            i2 = 0
            Do
                ' rndBase sets operand order: 0 puts the fraction first, 1 puts the whole number
                ' first; Mixed draws 0 or 1 on each attempt.
                Select Case Task
                    Case MultiplicationTaskEnumeration.FractionsOfWholeNumbers : rndBase = 0
                    Case MultiplicationTaskEnumeration.WholeNumbersXFractions : rndBase = 1
                    Case MultiplicationTaskEnumeration.Mixed : rndBase = MyRandom.Next(2)
                End Select

                selectedDenominator = denominatorArray(Utilities.GetRandomCounter200)
                ' The upper bound is exclusive here, as the + 1 on the whole-number draws shows,
                ' so the numerator runs from 1 to denominator - 1 and the fraction is always
                ' proper.
                selectedNominator = MyRandom.Next(1, selectedDenominator)
                wholeNumber = 0
                ' Whole part zero, so fraX is a plain fraction such as 3/4.
                fraX = New Fraction(selectedNominator, selectedDenominator, wholeNumber)

                nominator = 0
                denominator = 0
                ' Worked case with denominator 4 and range 1 to 9: a draw of 3 is raised to 4 and
                ' stays 4; a draw of 9 becomes (9 \ 4) * 4 = 8. Raising to the denominator first
                ' keeps the integer division from giving zero.
                If NoRemainders Then
                    '***CODE CHANGE***FY12  19Aug11
                    '1.) Added logic to prevent zero value for selectedWholeNumber.
                    selectedWholeNumber = MyRandom.Next(lowerLimit, upperLimit + 1)
                    If (selectedWholeNumber < selectedDenominator) Then selectedWholeNumber = selectedDenominator
                    ' Only values above 9 are rounded; after rounding, the multiple-of-denominator
                    ' step below still wins, as the property comment states.
                    If arrayRounding.Count > 0 Then If (selectedWholeNumber > 9) Then selectedWholeNumber = GetRoundedValue(selectedWholeNumber, arrayRounding)
                    selectedWholeNumber = (selectedWholeNumber \ selectedDenominator) * selectedDenominator
                Else
                    selectedWholeNumber = MyRandom.Next(lowerLimit, upperLimit + 1)
                    If (arrayRounding.Count > 0) Then If (selectedWholeNumber > 9) Then selectedWholeNumber = GetRoundedValue(selectedWholeNumber, arrayRounding)
                End If
                ' fraY carries only a whole number, with zero numerator and denominator.
                fraY = New Fraction(nominator, denominator, selectedWholeNumber)

                ' Compares against every value set made so far and stops at the first match; for
                ' the first exercise the loop body never runs.
                For i3 As Integer = 0 To i1 - 1
                    If (fraX = ValueSets.Item(i3).Fraction1) And (fraY = ValueSets.Item(i3).Fraction2) Then
                        duplicateFound = True
                        Exit For
                    Else
                        duplicateFound = False
                    End If
                Next

                If Not duplicateFound Then
                    '***CODE CHANGE***FY12 03Aug11
                    'Added rndBase check to properly create MultiplicationXWholeNumbersValueSet.
                    myValueSet = New MultiplicationXWholeNumbersValueSet
                    If (rndBase = 0) Then
                        myValueSet.Fraction1 = fraX
                        myValueSet.Fraction2 = fraY
                    Else
                        myValueSet.Fraction1 = fraY
                        myValueSet.Fraction2 = fraX
                    End If
                    ' Task records the operand order (0 or 1) so the exercise can lay out the pair
                    ' accordingly.
                    myValueSet.Task = rndBase
                    ValueSets.Add(myValueSet)
                    Exit Do
                Else
                    ' Reached on the 1001st attempt: the duplicate is stored anyway and counted,
                    ' so the set always ends with NumberOfExercises entries.
                    If (i2 = 1000) Then
                        '***CODE CHANGE***FY12 03Aug11
                        'Added rndBase check to properly create MultiplicationXWholeNumbersValueSet.
                        myValueSet = New MultiplicationXWholeNumbersValueSet
                        If (rndBase = 0) Then
                            myValueSet.Fraction1 = fraX
                            myValueSet.Fraction2 = fraY
                        Else
                            myValueSet.Fraction1 = fraY
                            myValueSet.Fraction2 = fraX
                        End If
                        myValueSet.Task = rndBase
                        ValueSets.Add(myValueSet)
                        DuplicateCount += 1
                        Exit Do
                    End If
                End If
                i2 += 1
            Loop While (i2 <= 1000)
        Next

        ' Flags the base class to report that duplicates could not be avoided.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Decodes Rounding into place codes 1 to 4; each case list holds exactly the values from 0 to
    ''' 15 with that bit set. Example: Rounding = 5 has bits 1 and 4, giving {1, 3}, i.e. tens or
    ''' thousands. Values outside 0 to 15 match no case and give an empty list.
    ''' </summary>
    Private Function GetSelectedRoundingArray() As ArrayList
        Dim arrayT As ArrayList

        arrayT = New ArrayList

        Select Case CInt(Rounding)
            Case 1, 3, 5, 7, 9, 11, 13, 15 : arrayT.Add(1)
        End Select

        Select Case CInt(Rounding)
            Case 2, 3, 6, 7, 10, 11, 14, 15 : arrayT.Add(2)
        End Select

        Select Case CInt(Rounding)
            Case 4, 5, 6, 7, 12, 13, 14, 15 : arrayT.Add(3)
        End Select

        Select Case CInt(Rounding)
            Case 8, 9, 10, 11, 12, 13, 14, 15 : arrayT.Add(4)
        End Select

        Return arrayT
    End Function

    ''' <summary>
    ''' Chooses one of the selected place codes at random on each call, so with several places
    ''' ticked each whole number may round differently; codes 1 to 4 pass -1 to -4 as the digit
    ''' count, matching Tens through Ten Thousands.
    ''' </summary>
    Private Function GetRoundedValue(ByVal value As Integer, ByVal arrayRounding As ArrayList) As Integer
        Dim value1 As Integer
        Dim selected = Utilities.GetRandomInteger(0, arrayRounding.Count)

        ' The list only ever holds codes 1 to 4, so one of these cases is taken.
        Select Case CInt(arrayRounding.Item(selected))
            Case 1 : value1 = Convert.ToInt32(Utilities.RoundMidPointAwayFromZero(CDec(value), -1))
            Case 2 : value1 = Convert.ToInt32(Utilities.RoundMidPointAwayFromZero(CDec(value), -2))
            Case 3 : value1 = Convert.ToInt32(Utilities.RoundMidPointAwayFromZero(CDec(value), -3))
            Case 4 : value1 = Convert.ToInt32(Utilities.RoundMidPointAwayFromZero(CDec(value), -4))
        End Select

        GetRoundedValue = value1
    End Function

    ''' <summary>
    ''' Each value set computes and keeps its own solution; generation and updates call this before
    ''' building exercises.
    ''' </summary>
    Private Sub UpdateValueSets()
        Dim valueSet As MultiplicationXWholeNumbersValueSet
        For Each valueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Discards the existing exercises and makes one per value set, in the same order.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer

        Me.Items.Clear()
        For i = 0 To ValueSets.Count - 1
            Dim exercise As New MultiplicationXWholeNumbersExercise(ValueSets.Item(i))
            ' EditItem uses this index to update the matching answer bank entry.
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub
    Private Sub CreateStructure()
        Dim exercise As Items.Exercise
        For Each exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Applies fonts and colors, then the shared answer line width, then dimensions, so each
    ''' exercise is measured with its final formatting.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim exercise As MultiplicationXWholeNumbersExercise
        Dim myFont As System.Drawing.Font = Appearance.MyFont
        ' The small font is 70% of the main size, e.g. 12 pt becomes 8.4 pt; it is created here
        ' and disposed at the end, while the main font belongs to Appearance and is left alone.
        Dim smallFontSize As Single = CSng(myFont.Size * 0.7)
        Dim smallFont As New System.Drawing.Font(myFont.FontFamily, smallFontSize, myFont.Style)

        For Each exercise In Me.Items
            exercise.RefreshStructureFormat(myFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()
        For Each exercise In Me.Items
            exercise.CalculateDimensions()
        Next
        smallFont.Dispose()
    End Sub
    ''' <summary>
    ''' Takes the widest answer label over all exercises and gives every exercise that width so the
    ''' answer lines line up; with no items the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim exercise As Items.Exercise
        Dim width As Integer
        Dim maxWidth As Integer
        For Each exercise In Items
            width = exercise.AcquireAnswerLabelWidth
            If (width > maxWidth) Then maxWidth = width
        Next

        For Each exercise In Me.Items
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders ValueSets by a scrambled index permutation, storing clones, then rebuilds the
    ''' exercises so ExerciseIndex matches the new positions.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim myValueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
        Dim myItems As New Items.ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        Dim i1 As Integer
        For i1 = 0 To ValueSets.Count - 1
            myValueSets.Add(CType(ValueSets.Item(scrambledIntegers(i1)).Clone, MultiplicationXWholeNumbersValueSet))
            myItems.Add(CType(Me.Items.Item(scrambledIntegers(i1)).Clone, Items.Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        Dim valueSet As MultiplicationXWholeNumbersValueSet
        For Each valueSet In myValueSets
            Me.ValueSets.Add(CType(valueSet.Clone, MultiplicationXWholeNumbersValueSet))
        Next

        ' Exercises are recreated from the reordered value sets rather than kept from before.
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName holding the general properties, the base class
    ''' content, then a ValueSets element with one child per value set; ReadElement expects this
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim valueSet As MultiplicationXWholeNumbersValueSet
        For Each valueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes settings only, with no value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Reads the general properties and base data, then finds the first ValueSets descendant; each
    ''' child element is one value set, and its own child elements are passed to ReadXml.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim iterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iterator1.MoveNext()
            iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
            If iterator1.Count > 0 Then
                Do While iterator1.MoveNext
                    Dim iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
                    Dim valueSet = New MultiplicationXWholeNumbersValueSet
                    valueSet.ReadXml(iterator2)
                    ' Read value sets are appended to ValueSets without clearing it first.
                    ValueSets.Add(valueSet)
                Loop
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
    ''' Handles only exercises of this class; when the edit is accepted, the answer bank entry at
    ''' that exercise's index gets the new formatted solution. Any other item, or a cancelled edit,
    ''' returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise = TryCast(item, MultiplicationXWholeNumbersExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so the value set collection is replaced with
        ' its own clone to keep the copy from sharing it; the base Clone overload then completes
        ' the copy.
        Dim myClone As MultiplicationXWholeNumbers = CType(MemberwiseClone(), MultiplicationXWholeNumbers)
        myClone._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of MultiplicationXWholeNumbersValueSet))
        myClone = CType(Me.Clone(myClone), MultiplicationXWholeNumbers)
        Return myClone
    End Function
End Class
End Namespace
