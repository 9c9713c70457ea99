' Produces number-notation exercises: random numbers from a range are stored as value sets, each
' value set gets a solution for the chosen task, and each is wrapped in one exercise item.
' Generation runs GenerateNewData, SetSolutions, CreateExercises and CreateStructure in that
' order. Opening a saved document skips data generation and rebuilds from the value sets that
' ReadElement loaded. ValueSets and Items run in parallel: item i is built from value set i and
' carries ExerciseIndex i, which EditItem uses to update the answer bank. Layout passes give every
' exercise the widest number and answer label widths so columns line up.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid
Public Class ExpandedNotation
    Inherits ExerciseSet

#Region " Fields "
    ''' <summary>
    ''' Holds one value set per exercise, in the same order as Items. GenerateNewData and Shuffle
    ''' rewrite it, and ReadElement appends to it.
    ''' </summary>
    Private _valueSets As New TCollection(Of ExpandedNotationValueSet)
    Private _exercisesPerRow As String = "Auto"
    ''' <summary>
    ''' Must be one of the strings matched in SetDefaultInstructions; any other text leaves the
    ''' instructions unchanged.
    ''' </summary>
    Private _task As String = "Standard to Words"
    ''' <summary>
    ''' The defaults give a range of 10 to 9999. The grid validator limits each end to 1 through
    ''' 9,999,999,999,999, and GenerateNewData passes the low end through CheckMinValue against the
    ''' high end before use.
    ''' </summary>
    Private _rangeHigh As Long = 9999
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' Declared String but initialised from the number 0, so implicit conversion stores "0". The
    ''' value is consumed by AcquireDecimalMultipliers.
    ''' </summary>
    Private _decimalPlaces As String = 0
    ''' <summary>
    ''' When False, SetDefaultInstructions returns at once and any custom instruction text is kept.
    ''' </summary>
    Private _useDefaultInstructions As Boolean = True
#End Region

#Region " Properties and Collections "

    ''' <summary>
    ''' Read-only, so callers change the contents but not the collection itself; only Clone swaps in
    ''' a different collection.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of ExpandedNotationValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))>
    Public Overrides Property ExercisesPerRow() As String
        Get
            Return _exercisesPerRow
        End Get
        Set(ByVal value As String)
            _exercisesPerRow = value
        End Set
    End Property

    ''' <summary>
    ''' The displayed choices are the same strings stored in Task, so a pick in the grid can be read
    ''' directly by SetDefaultInstructions and the value sets.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs("Standard to Words", "Words to Standard", "Standard to Expanded", "Expanded to Standard", "Standard to Full Expanded", "Full Expanded to Standard", "Standard to Place Value", "Place Value to Standard")>
    Public Property Task As String
        Get
            Return _task
        End Get
        Set(ByVal value As String)
            _task = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999999999L)>
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999999999L)>
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property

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

    <Browsable(True)>
    <Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property DecimalPlaces As String
        Get
            Return _decimalPlaces
        End Get
        Set(value As String)
            _decimalPlaces = value
        End Set
    End Property

    'Default Instructions.
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property UseDefaultInstructions As Boolean
        Get
            Return _useDefaultInstructions
        End Get
        Set(ByVal value As Boolean)
            _useDefaultInstructions = value
        End Set
    End Property
#End Region

#Region " Methods "

    Public Overrides Sub GetProperties(propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim catInitial As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        ' The category returned here is the parent for every property appended below, so it must
        ' be obtained first.
        catInitial = GetInitialProperties(propGrid)

        'Use Default Instructions.
        prop = propGrid.AppendProperty(catInitial, 2, "Use Default Instructions", Me, "UseDefaultInstructions", "")
        ' A checkbox feel and look are paired so the Boolean is edited by ticking instead of
        ' typing.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets whether the default instructions are used in place of any custom instructions."

        'Task.
        prop = propGrid.AppendProperty(catInitial, 3, "Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' One row of height per radio option (eight for Task, two for Distribution), so every
        ' choice is visible at once.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        ' Task is tagged ExerciseSetUpdateSecondary, the name of the override that resets
        ' instructions and solutions without drawing new numbers. The range, distribution and
        ' decimal settings instead carry the ExerciseSetGenerate tag.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary
        prop.Property.Comment = "Sets the activity task."

        'Range High.
        Dim msg As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " _
                          & 9999999999999L.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        prop = propGrid.AppendProperty(catInitial, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & msg
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low.
        prop = propGrid.AppendProperty(catInitial, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & msg
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution.
        prop = propGrid.AppendProperty(catInitial, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Decimal Places.
        prop = propGrid.AppendProperty(catInitial, 8001, "Decimals", Me, "DecimalPlaces", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places."

        ' Called last so the base class's trailing properties follow this set's own entries.
        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        MyBase.New()
        ElementName = "ExpandedNotation"
        Name = "Expanded Notation"
        ' Runs with the default Task, so a new set starts with "Write each value in words."
        SetDefaultInstructions()
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Values must exist before solutions can be calculated, and exercises must exist before their
    ''' structure is built; the base call runs last, after this set's items are complete.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' No new numbers are drawn here. Solutions are recalculated from the current Task for the
    ''' value sets that ReadElement loaded, then exercises, structure and formatting are rebuilt
    ''' before the base class gets the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        'Set the solutions, then create the exercises and structure.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()

        'Refresh the structure.
        MyBase.Refresh()
        ' Runs after the base refresh so exercise fonts, colours and dimensions reflect the
        ' current appearance and numbering settings.
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Only solutions are recalculated; exercises and their structure are not rebuilt here.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        'Set solutions.
        SetSolutions()

        MyBase.ExerciseSetUpdate()

    End Sub

    Public Overrides Sub ExerciseSetUpdateSecondary()

        ' Instructions come first because a Task change affects both the instruction text and
        ' every solution.
        SetDefaultInstructions()

        SetSolutions()

        MyBase.ExerciseSetUpdateSecondary()

    End Sub

    Public Overrides Sub GenerateNewData()

        'Create the local variables.
        Dim vSet As ExpandedNotationValueSet
        Dim value As Decimal
        Dim c As Integer
        Dim duplicate As Boolean
        Dim lo As Long = RangeLow, hi As Long = RangeHigh
        ' Each draw is multiplied by an entry of this table chosen by GetRandomCounter100, so
        ' DecimalPlaces affects values only through this table.
        Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(DecimalPlaces, 100)
        Dim ranges As TCollection(Of DigitRange)

        'Set the range.
        lo = Utilities.CheckMinValue(lo, hi)
        ' Ranges are built from the already corrected low end, so both the draw and the
        ' distribution use the same bounds.
        ranges = Utilities.SetRanges(lo, hi)

        'Load the value sets, making sure there are no duplicates.
        ValueSets.Clear()
        DuplicateCount = 0
        ' One value set is produced per exercise. Each gets up to 1001 attempts (c from 0 to 1000)
        ' at a value not already present.
        For j As Integer = 0 To NumberOfExercises - 1
            For c = 0 To 1000
                value = Utilities.GetRandomLong(lo, hi, Distribution, ranges)
                value *= multipliers(Utilities.GetRandomCounter100)
                ' Only earlier value sets are compared, so for the first exercise the loop is
                ' empty and duplicate stays False.
                For i As Integer = 0 To j - 1
                    ' The comparison runs on the scaled Decimal. Two draws of 1234 scaled by the
                    ' same multiplier collide, while the same draw scaled by different multipliers
                    ' gives different values and passes.
                    If value = ValueSets(i).Number Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If Not duplicate Then
                    vSet = New ExpandedNotationValueSet
                    vSet.Number = value
                    ValueSets.Add(vSet)
                    Exit For
                Else
                    'Check for duplicate override.
                    If c = 1000 Then
                        vSet = New ExpandedNotationValueSet
                        vSet.Number = value
                        ValueSets.Add(vSet)
                        DuplicateCount += 1
                    End If
                End If
            Next c
        Next j

        'Set the flag to show duplicate values, if necessary.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    Private Sub SetSolutions()

        For Each vSet As ExpandedNotationValueSet In ValueSets
            ' Each value set is given the current Task before computing, so any Task change needs
            ' this method rerun for the solutions to match.
            vSet.Task = Task
            vSet.CalculateSolution()
        Next

    End Sub

    Private Sub SetDefaultInstructions()

        If Not UseDefaultInstructions Then Exit Sub

        ' Tasks that produce the same kind of answer share text; for example, both expanded forms
        ' ask for "the expanded notation".
        Select Case Task
            Case "Standard to Words"
                Instructions.Text = "Write each value in words."
            Case "Words to Standard"
                Instructions.Text = "Provide the standard notation for each value."
            Case "Standard to Expanded"
                Instructions.Text = "Provide the expanded notation for each value."
            Case "Expanded to Standard"
                Instructions.Text = "Provide the standard notation for each value."
            Case "Standard to Full Expanded"
                Instructions.Text = "Provide the expanded notation for each value."
            Case "Full Expanded to Standard"
                Instructions.Text = "Provide the standard notation for each value."
            Case "Standard to Place Value"
                Instructions.Text = "Provide the place value notation for each value."
            Case "Place Value to Standard"
                Instructions.Text = "Provide the standard notation for each value."
        End Select

    End Sub

    Public Sub CreateExercises()

        ' Rebuilding from empty keeps item i paired with value set i, and ExerciseIndex records
        ' that position.
        Me.Items.Clear()

        Dim exercise As ExpandedNotationExercise
        For vSetIndex As Integer = 0 To ValueSets.Count - 1
            exercise = New ExpandedNotationExercise(ValueSets(vSetIndex))
            exercise.ExerciseIndex = vSetIndex
            Me.Items.Add(exercise)
        Next

    End Sub

    Public Sub CreateStructure()

        ' Typed as the base Exercise because structure creation needs only the common member.
        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        Dim exercise As ExpandedNotationExercise
        ' Every exercise is formatted in a first pass, and dimensions are calculated only in a
        ' second pass after all formatting is applied.
        For Each exercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise In Me.Items
            exercise.CalculateDimensions()
        Next

    End Sub

    Public Overrides Sub AdjustQuestionsToFitColumnWidth(columnWidth As Integer, numberOfItemColumns As Integer)

        'Acquire column widths.
        Dim width As Integer, maxNumberWidth As Integer
        ' The widest number label across all exercises sets the width reserved for numbering, so
        ' every exercise gets the same answer area.
        For Each exercise As ExpandedNotationExercise In Me.Items
            If exercise.AcquireNumberLabelWidth > maxNumberWidth Then maxNumberWidth = exercise.AcquireNumberLabelWidth
        Next
        ' The extra 8 is subtracted only when there is more than one column. With columnWidth 300
        ' and a widest label of 20, two columns give 300-20-4-8 = 268 and one column gives 276.
        If numberOfItemColumns > 1 Then
            width = columnWidth - maxNumberWidth - 4 - 8
        Else
            width = columnWidth - maxNumberWidth - 4
        End If

        'Change the width.
        For Each exercise As ExpandedNotationExercise In Me.Items
            exercise.ReCalculateDimensions(width)
        Next

        'Call for expanded lines to be determined.
        For Each exercise As ExpandedNotationExercise In Me.Items
            ' Runs after every exercise has its new width from the previous loop.
            exercise.CreateExpandedLines()
        Next

        ' Label widths change after the resize above, so answer lines are aligned afterwards.
        SetAnswerLines()

    End Sub

    ''' <summary>
    ''' Two maxima are collected across all exercises and then applied to each one, so number labels
    ''' and answer lines line up down the column. With no items both stay 0 and nothing is changed.
    ''' </summary>
    Public Sub SetAnswerLines()

        'Adjust the lines to the maximum values.
        Dim aexercise As ExpandedNotationExercise
        Dim maxAnswerWidth As Integer
        For Each aexercise In Me.Items
            Dim width As Integer = aexercise.AcquireAnswerLabelWidth
            If width > maxAnswerWidth Then maxAnswerWidth = width
        Next
        Dim maxNumberLabelWidth As Integer
        For Each aexercise In Me.Items
            Dim width As Integer = aexercise.AcquireNumberLabelWidth
            If width > maxNumberLabelWidth Then maxNumberLabelWidth = width
        Next
        For Each aexercise In Me.Items
            aexercise.NumberLabelWidth = maxNumberLabelWidth
            aexercise.AnswerLineWidth = maxAnswerWidth
            aexercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()

        'Get the items.
        Dim vSets As New TCollection(Of ExpandedNotationValueSet)
        Dim items As New ItemCollection
        ' The same scrambled index picks both the value set and the item placed at position i, so
        ' each pair stays together.
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            vSets.Add(DirectCast(ValueSets.Item(scrambledIntegers(i)).Clone, ExpandedNotationValueSet))
            items.Add(DirectCast(Me.Items.Item(scrambledIntegers(i)).Clone, Exercise))
        Next

        'Clear the current collections.
        ValueSets.Clear()
        Me.Items.Clear()

        'Load the items back into the collections.
        For Each vSet As ExpandedNotationValueSet In vSets
            ValueSets.Add(DirectCast(vSet.Clone, ExpandedNotationValueSet))
        Next
        ' Exercises are rebuilt from the reordered value sets, so ExerciseIndex again runs 0 to
        ' n-1 in the new order; structure is recreated, but RefreshStructure is not called here.
        Me.CreateExercises()
        Me.CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the general properties, then the base class content, then a ValueSets element holding
    ''' one child per value set, all inside this set's element.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        'Write the start element.
        writer.WriteStartElement(ElementName, "http://www.resourcestudio.example")

        'Write the general properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write the base class.
        writer = MyBase.WriteElement(writer)

        'Write the Value sets.
        writer.WriteStartElement("ValueSets", "http://www.resourcestudio.example")
        For Each vSet As ExpandedNotationValueSet In ValueSets
            writer = vSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'Write the end element.
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes settings only, with no value sets, so the output carries options rather than
    ''' generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        'Write the general properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write the base class.
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        ' A missing iterator returns quietly, leaving the set as it was.
        If iterator Is Nothing Then Exit Sub

        'Read the general properties.
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read the exercise set base class.
        MyBase.ReadElement(iterator)

        'Read the value sets.
        Dim itV As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.resourcestudio.example", True)
        itV.MoveNext()
        itV = itV.Current.SelectChildren(XPathNodeType.Element)
        ' An empty ValueSets element adds nothing. Otherwise each child element becomes one value
        ' set, read from that child's own element children and appended to ValueSets.
        If itV.Count > 0 Then
            Dim vSet As ExpandedNotationValueSet
            Dim itC As XPathNodeIterator
            Do While itV.MoveNext
                vSet = New ExpandedNotationValueSet
                itC = itV.Current.SelectChildren(XPathNodeType.Element)
                vSet.ReadXml(itC)
                ValueSets.Add(vSet)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        'Read the general properties.
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            'Read the base class.
            MyBase.ReadOptions(iterator)
        End If

    End Sub

    ''' <summary>
    ''' The function falls through with its default of False for a null item, a non-exercise item,
    ''' another exercise type, or a cancelled edit. It returns True only after the answer bank entry
    ''' at the exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean

        If item Is Nothing Then Exit Function
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

        Dim exercise As ExpandedNotationExercise = TryCast(item, ExpandedNotationExercise)
        If exercise IsNot Nothing Then
            If exercise.Edit Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True 'Refresh the answer bank.
            End If
        End If

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies the reference to the value set collection, so the next line gives
        ' the copy its own cloned collection before the base class completes the clone.
        Dim obj As ExpandedNotation = DirectCast(Me.MemberwiseClone, ExpandedNotation)
        obj._valueSets = DirectCast(ValueSets.Clone, TCollection(Of ExpandedNotationValueSet))
        obj = DirectCast(MyBase.Clone(obj), ExpandedNotation)
        Return obj

    End Function

#End Region

End Class
