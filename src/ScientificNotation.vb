' Builds a worksheet activity of scientific-notation exercises from randomly generated numbers and
' exposes its settings to a property grid. GenerateNewData fills ValueSets with one number per
' exercise, SetSolutions gives each value set its task and solution, CreateExercises wraps each
' value set in an exercise whose index matches its position, and CreateStructure and
' RefreshStructure lay the exercises out. ExerciseSetGenerate runs that whole chain.
' SetupAfterOpen instead starts from value sets already read by ReadElement, and ExerciseSetUpdate
' only redoes the solutions. ValueSets and the inherited Items collection are kept in step by
' position, and EditItem relies on that when it updates the answer bank.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Validation
Imports ZallaLor.MathResourceStudio6.Windows
Imports VisualHint.SmartPropertyGrid

Public Class ScientificNotation
    Inherits ExerciseSet
#Region "Property Variables"
    ''' <summary>
    ''' Holds one value set per exercise; its order sets each exercise's ExerciseIndex and so its
    ''' answer-bank slot.
    ''' </summary>
    Private _valueSets As New TCollection(Of ScientificNotationValueSet)
    Private _task As ScientificNotationTaskEnumeration = ScientificNotationTaskEnumeration.NotationToNumber
    ''' <summary>
    ''' The default range runs from 10 to 9,999,999; GenerateNewData checks the low end against the
    ''' high end before drawing.
    ''' </summary>
    Private _rangeHigh As Long = 9999999L
    Private _rangeLow As Long = 10L
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Kept as text and passed to Utilities.AcquireDecimalMultipliers, which turns it into the pool
    ''' of multipliers used by GenerateNewData.
    ''' </summary>
    Private _decimals As String = CStr(0)
#End Region

#Region "Properties"
    Public ReadOnly Property ValueSets As TCollection(Of ScientificNotationValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs({
        "Notation to Number",
        "Number to Notation",
        "Mixed"})>
    Public Property Task As ScientificNotationTaskEnumeration
        Get
            Return _task
        End Get
        Set(value As ScientificNotationTaskEnumeration)
            _task = value
        End Set
    End Property
    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property
    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property
    <Browsable(True),
     PropertyValueDisplayedAs({
        "Normal",
        "Balanced"})>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    <Browsable(True),
     TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
     Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property
#End Region

#Region "PropertyGrid Functions"
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim p As PropertyEnumerator = Nothing
        Dim ps As PropertyEnumerator = Nothing
        p = GetInitialProperties(propGrid)

        ' Task carries the ExerciseSetUpdate tag, which matches ExerciseSetUpdate: that method
        ' only reassigns tasks and solutions. The range, distribution and decimal entries below
        ' carry ExerciseSetGenerate because they change the numbers themselves.
        ps = propGrid.AppendProperty(p, 3, "Task", Me, "Task", "")
        With ps.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            ' Gives one row per displayed option, so the three Task choices get three rows.
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Tag = PropertyTagEnumeration.ExerciseSetUpdate
            .Comment = "Sets the specific task for this activity."
        End With

        ' Built from the same bounds as the PropertyValidatorMinMax attributes, so the comment
        ' text matches the accepted values; N0 adds the current culture's group separators and no
        ' decimals.
        Dim range As String =
            (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) &
            " to " &
            9999999999999999L.ToString("N0", CultureInfo.CurrentCulture)
        ps = propGrid.AppendProperty(p, 1, "Range High", Me, "RangeHigh", "")
        With ps.Property
            .Comment = "Sets the high end of the value range. Valid values: " & range
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End With
        ps = propGrid.AppendProperty(p, 1, "Range Low", Me, "RangeLow", "")
        With ps.Property
            .Comment = "Sets the low end of the value range. Valid values: " & range
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End With
        ps = propGrid.AppendProperty(p, 3, "Distribution", Me, "Distribution", "")
        With ps.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Comment = "Determines whether numbers have a " &
             "normal or balanced distribution of values across the selected range."
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End With
        ps = propGrid.AppendProperty(p, 8001, "Decimals", Me, "Decimals", "")
        With ps.Property
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
            .Comment = "Sets the number of decimal places in each number."
        End With

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "Constructor(s)"
    Public Sub New()
        ElementName = "ScientificNotation"
        Name = "Scientific Notation"
        Instructions.Text = "Provide the scientific notation for each value."
        ' Turns on the answer bank that EditItem updates after an exercise is edited.
        HasAnswerBank = True
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Order matters: solutions need the fresh value sets, exercises wrap those value sets, and the
    ''' structure is built on the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Skips GenerateNewData, so the value sets read from the file are kept. With the Mixed task,
    ''' SetSolutions draws each value set's direction again, so it can differ from the saved one.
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
    ''' Keeps the numbers and exercises as they are and reruns only task assignment and solution
    ''' calculation on the existing value sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim valueSet As ScientificNotationValueSet = Nothing
        Dim number As Long
        Dim realNumber As Decimal
        Dim rationalNumber As Decimal
        Dim rangeLo As Long = RangeLow
        Dim rangeHi As Long = RangeHigh
        Dim attempts As Integer
        Dim isDuplicate As Boolean
        ' An array indexed by GetRandomCounter100 below; an entry equal to 1 leaves the drawn
        ' number whole.
        Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)
        Dim ranges As TCollection(Of DigitRange)
        'Make sure the minimum range is at least as low as the maximum range.
        rangeLo = Utilities.CheckMinValue(rangeLo, rangeHi)
        ' The digit ranges and Distribution together steer GetRandomLong toward a normal or
        ' balanced spread of values.
        ranges = Utilities.SetRanges(rangeLo, rangeHi)
        ValueSets.Clear()
        DuplicateCount = 0
        ' Each exercise gets exactly one value set. A try that differs from all earlier numbers is
        ' added at once. If attempts 0 through 999 all hit duplicates, the try at attempts = 1000
        ' is added anyway and counted in DuplicateCount, and then attempts reaches 1001 and ends
        ' the loop.
        For i As Integer = 0 To NumberOfExercises - 1
            attempts = 0
            Do
                number = Utilities.GetRandomLong(rangeLo, rangeHi, Distribution, ranges)
                rationalNumber = multipliers(Utilities.GetRandomCounter100)
                ' Whole numbers go through RoundToRandomValue before scaling; decimal multipliers
                ' leave the drawn number as it is.
                If rationalNumber = 1 Then
                    number = Utilities.RoundToRandomValue(number)
                End If
                realNumber = number * rationalNumber
                'Check for duplicate.
                For j As Integer = 0 To i - 1
                    ' Uses exact Decimal comparison, and only against entries added in this run,
                    ' since ValueSets was cleared above.
                    If realNumber = ValueSets(j).Number Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next
                'Add if it's not an exact duplicate.
                If Not isDuplicate Then
                    valueSet = New ScientificNotationValueSet
                    valueSet.Number = realNumber
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    If attempts = 1000 Then
                        valueSet = New ScientificNotationValueSet
                        valueSet.Number = realNumber
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                attempts += 1
            Loop Until attempts > 1000
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    'Creates any answers that aren't specified in editors.
    Private Sub SetSolutions()
        For Each valueSet As ScientificNotationValueSet In ValueSets
            Select Case Task
                Case ScientificNotationTaskEnumeration.NotationToNumber
                    valueSet.Task = Task
                Case ScientificNotationTaskEnumeration.NumberToNotation
                    valueSet.Task = Task
                Case ScientificNotationTaskEnumeration.Mixed
                    ' Next(2) yields 0 or 1, cast straight to the enumeration, so each value set
                    ' independently gets the member with one of those underlying values.
                    valueSet.Task = CType(MyRandom.Next(2), ScientificNotationTaskEnumeration)
            End Select
            ' Runs for every task choice, so the solution always follows the task just assigned.
            valueSet.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        Dim i As Integer, exercise As ScientificNotationExercise
        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            exercise = New ScientificNotationExercise(ValueSets(i))
            ' The index equals the value set's position; EditItem uses it to address the matching
            ' answer-bank entry.
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' The For Each casts every item to ScientificNotationExercise, which holds because
        ' CreateExercises adds only that type.
        For Each exercise As ScientificNotationExercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            ' Dimensions are calculated after the fonts and numbering have been set on the
            ' exercise.
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of ScientificNotationValueSet)
        Dim newItems As New ItemCollection
        ' ints(i) picks which old value set lands at position i in the new order.
        Dim ints As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(ints(i)).Clone, ScientificNotationValueSet))
            newItems.Add(CType(Me.Items(ints(i)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As ScientificNotationValueSet In newValueSets
            ValueSets.Add(CType(valueSet.Clone, ScientificNotationValueSet))
        Next
        ' Rebuilding the exercises renumbers ExerciseIndex to the new positions, which keeps
        ' items, value sets and answer-bank slots aligned.
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub
#End Region

#Region "Read/Write Functions"
#Region "Write"
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        ' The activity element holds the General properties, then the base data, then a ValueSets
        ' element with one child per value set; ReadElement reads them back in that order.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        'Write ValueSets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ScientificNotationValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        ' Closes ValueSets first, then the activity element.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes settings only, without the value sets, so options can be stored apart from the
    ''' generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Write Base Options
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
#End Region

#Region "Read"
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        Dim child As XPathNodeIterator
        If iterator Is Nothing Then Exit Sub

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Read BaseValues
        MyBase.ReadElement(iterator)
        'Read ValueSets
        child = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the first ValueSets element found at or under the current node; each of its
        ' element children is one value set.
        child.MoveNext()
        child = child.Current.SelectChildren(XPathNodeType.Element)
        If child.Count > 0 Then
            Dim subChild As XPathNodeIterator
            Dim valueSet As ScientificNotationValueSet
            While child.MoveNext
                valueSet = New ScientificNotationValueSet
                subChild = child.Current.SelectChildren(XPathNodeType.Element)
                ' Each value set reads from its own child elements rather than from the wrapper
                ' node.
                valueSet.ReadXml(subChild)
                ' Added in saved order, so the ExerciseIndex values rebuilt later by
                ' CreateExercises match the file.
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Read BaseOptions
        MyBase.ReadOptions(iterator)
    End Sub
#End Region
#End Region

#Region "Edit a specific item"
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        Dim exercise As ScientificNotationExercise = Nothing

        If item Is Nothing Then Return False

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            exercise = TryCast(item, ScientificNotationExercise)
            ' Only when Edit returns True is the answer-bank entry at the exercise's index
            ' replaced with the newly formatted solution.
            If exercise IsNot Nothing AndAlso exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex,
                                            exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "Clone"
    Public Overrides Function Clone() As Object
        Dim es As ScientificNotation = CType(Me.MemberwiseClone, ScientificNotation)
        ' MemberwiseClone would leave the copy sharing this collection, so the copy gets its own
        ' cloned collection before MyBase.Clone handles the inherited members.
        es._valueSets = CType(Me.ValueSets.Clone, TCollection(Of ScientificNotationValueSet))
        es = CType(MyBase.Clone(es), ScientificNotation)
        Return es
    End Function
#End Region

End Class
