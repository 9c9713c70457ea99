' Builds a set of multiples exercises: it draws distinct random numbers between RangeLow and
' RangeHigh, computes each one's multiples and wraps every value set in an exercise item.
' ExerciseSetGenerate runs new data, solutions, exercise creation and structure in that order,
' while SetupAfterOpen takes the same path from value sets loaded by ReadElement and adds a
' structure refresh. ValueSets and Items stay in the same order, with each exercise's
' ExerciseIndex equal to its position, which EditItem relies on when it updates the answer bank.
' Settings are exposed through a property grid, tagged by whether a change needs new numbers or
' only new solutions.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class Multiples
    Inherits ExerciseSet

#Region "Fields (1)"

    ''' <summary>
    ''' Kept parallel to Items: the value set at index i feeds the exercise at Items(i).
    ''' </summary>
    Private _valueSets As New TCollection(Of MultiplesValueSet)

#End Region 'Fields

#Region "Properties (5)"

    ' Public Properties (5) 

    Public ReadOnly Property ValueSets() As TCollection(Of MultiplesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Valids: 0-9999 Value range: 0-9999
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)>
    Public Property RangeHigh() As Integer = 99

    ''' <summary>
    ''' Valids: 0-9999 Value range: 0-9999
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)>
    Public Property RangeLow() As Integer = 1

    ''' <summary>
    ''' Valids: Normal, Balanced
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration = DistributionEnumeration.Balanced

    ''' <summary>
    ''' Valids: 1-10
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 10)>
    Public Property NumberOfMultiples() As Integer = 5

#End Region 'Properties

#Region "Methods (19)"

    ' Public Methods (18) 

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim level1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        level1 = GetInitialProperties(propGrid)

        ' Message to be used when setting new range values
        Dim comment As String = 0.ToString("N0",
                                           CultureInfo.CurrentCulture) + " to " + 9999.ToString("N0",
                                                                                       CultureInfo.CurrentCulture)

        ' Enter Everthing from RangeHigh through NumberOfMultiples after the simple properties
        ' Must enter a seperate enumerator entry for each list, group, dropdown, etc. item.
        enumerator = propGrid.AppendProperty(level1,
                                               1,
                                               "Range High",
                                               Me,
                                               "RangeHigh",
                                               "")
        enumerator.Property.Comment = "Sets the high end of the value range. Valid values: " + comment

        ' Range High, Range Low and Distribution are tagged ExerciseSetGenerate because changing
        ' them calls for a new set of numbers.
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(level1,
                                               1,
                                               "Range Low",
                                               Me,
                                               "RangeLow",
                                               "")
        enumerator.Property.Comment = "Sets the low end of the value range. Valid values: " + comment

        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(level1,
                                               3,
                                               "Distribution",
                                               Me,
                                               "Distribution",
                                               "")

        enumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        enumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' The row grows to one line per displayed value, two here for Normal and Balanced, so each
        ' radio button is visible.
        enumerator.Property.HeightMultiplier = enumerator.Property.Value.GetDisplayedValues().Length

        enumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(level1,
                                               4,
                                               "Number of Multiples",
                                               Me,
                                               "NumberOfMultiples",
                                               "")

        enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")

        ' Changing only the count of multiples keeps the chosen numbers, since ExerciseSetUpdate
        ' just reruns SetSolutions.
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        enumerator.Property.Comment = "Determines the number of multiples to list for each number."

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "Multiples"
        MyBase.Name = "Multiples"
        Instructions.Text = "List the multiples for each number."
        HasAnswerBank = True
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: solutions need the new value sets, and exercises must wrap those value
        ' sets before their structure can be built.
        GenerateNewData()
        SetSolutions()

        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' GenerateNewData is not called, so the numbers read from the file are kept and their
        ' solutions are recomputed from them.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim valueSet As MultiplesValueSet

        'Our new range should be between these two values
        Dim min As Integer = RangeLow
        Dim max As Integer = RangeHigh
        min = Utilities.CheckMinValue(min, max)

        Dim number As Integer
        Dim duplicateFound As Boolean

        Dim counter As Integer

        'The while loop is in case min = max
        'Basically, if a number is repeated n times, we want
        'to redo that number.
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(min, max)
        ValueSets.Clear()
        DuplicateCount = 0 'Set the duplicate count to 0 before creating the solutions
        For i As Integer = 0 To NumberOfExercises - 1
            counter = 0
            ' Each number is redrawn until it differs from all earlier ones; after 1000 repeats
            ' the next repeat is kept, counted in DuplicateCount, and the loop ends because
            ' counter passes 1000. With RangeLow and RangeHigh both 5 and three exercises, all
            ' three get 5 and DuplicateCount ends at 2.
            Do
                number = Utilities.GetDistributedRandomInteger(min,
                                                                max,
                                                                Distribution,
                                                                ranges)

                ' For i = 0 there is nothing to compare and duplicateFound is still its initial
                ' False; otherwise it ends True only if some earlier value set matches.
                For j As Integer = 0 To i - 1
                    If number = ValueSets(j).NumericValue Then
                        duplicateFound = True
                        Exit For
                    Else
                        duplicateFound = False
                    End If
                Next
                If Not duplicateFound Then
                    valueSet = New MultiplesValueSet()
                    valueSet.NumericValue = number
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    If counter = 1000 Then
                        valueSet = New MultiplesValueSet()
                        valueSet.NumericValue = number
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                    counter += 1
                End If
            Loop Until counter > 1000
        Next
        ' ShowDuplicates is raised whenever at least one repeated number had to be kept.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Sub SetSolutions()
        For Each valueSet As MultiplesValueSet In ValueSets
            ' The set-wide count is copied into every value set before calculating, so all
            ' exercises list the same number of multiples.
            valueSet.NumberOfMultiples = NumberOfMultiples
            valueSet.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        ' Rebuilding from scratch keeps Items in step with ValueSets and sets each ExerciseIndex
        ' to the exercise's position.
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New MultiplesExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each item As Item In Items
            Dim exercise As Exercise = CType(item, Exercise)
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' The factor is computed once and given to every exercise, so all of them use the same
        ' value.
        Dim factor As Integer = AcquireCurrencyAlignmentFactor()
        For Each item As Item In Items
            Dim exercise As MultiplesExercise = CType(item, MultiplesExercise)
            exercise.CurrencyAlignmentFactor = factor
            exercise.RefreshStructureFormat(Appearance.MyFont,
                                            Appearance.MyColor,
                                            Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont,
                                           Numbering.MyColor)
        Next
        ' Answer lines are set once every exercise is formatted, so the widths SetAnswerLines
        ' compares follow the refreshed text and font.
        SetAnswerLines()
        For Each item As Item In Items
            Dim exercise As MultiplesExercise = CType(item, MultiplesExercise)
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Sub SetAnswerLines()
        Dim exercise As Exercise
        Dim maxWidth As Integer
        Dim newWidth As Integer

        ' maxWidth starts at 0, so answer widths 40, 65 and 52 give every exercise a line width of
        ' 65, and an empty set changes nothing.
        For Each item As Item In Items
            exercise = CType(item, Exercise)
            newWidth = exercise.AcquireAnswerLabelWidth()
            If newWidth > maxWidth Then
                maxWidth = newWidth
            End If
        Next

        For Each item As Item In Items
            exercise = CType(item, Exercise)
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim tempList As New TCollection(Of MultiplesValueSet)

        Dim tempExercises As New ItemCollection

        ' shuffledIntegers(i) gives the old index to place at position i, and the value sets are
        ' cloned into that new order.
        Dim shuffledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            tempList.Add(CType(ValueSets(shuffledIntegers(i)).Clone(), MultiplesValueSet))
            tempExercises.Add(CType(Items(shuffledIntegers(i)).Clone(), Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As MultiplesValueSet In tempList
            ValueSets.Add(CType(valueSet.Clone(), MultiplesValueSet))
        Next

        ' Exercises are rebuilt from the reordered value sets, so ExerciseIndex follows the new
        ' order; RefreshStructure is not called here.
        CreateExercises()
        CreateStructure()
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' The element holds the General properties, then the base content, then a ValueSets
        ' element with one child per value set, the layout ReadElement expects.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As MultiplesValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'Close ValueSets
        writer.WriteEndElement() 'Close Multiples
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            ' Read container properties
            MyBase.ReadElement(iterator)
            ' Read value Sets
            Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' MoveNext positions the iterator on the first ValueSets element found; each element
            ' child of it is one value set.
            iter.MoveNext()
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            If iter.Count > 0 Then
                Dim tempIterator As XPathNodeIterator
                Dim valueSet As MultiplesValueSet
                Do While iter.MoveNext
                    ' Each value set's child elements are handed to its ReadXml, and the result is
                    ' appended to whatever ValueSets already holds.
                    valueSet = New MultiplesValueSet()
                    tempIterator = iter.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(tempIterator)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            ' Only exercise items are edited; any other item, or a cancelled or empty edit,
            ' returns False.
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As MultiplesExercise = TryCast(item, MultiplesExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        ' The answer bank entry is located by ExerciseIndex, which depends on that
                        ' index matching the exercise's position.
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim copy As Multiples = CType(MemberwiseClone(), Multiples)
        ' MemberwiseClone would leave both objects sharing one ValueSets collection, so the copy
        ' gets its own clone before the base class finishes copying.
        copy._valueSets = CType(ValueSets.Clone(), TCollection(Of MultiplesValueSet))
        copy = CType(MyBase.Clone(copy), Multiples)

        Return copy
    End Function

#End Region 'Methods

End Class
