' Generates and keeps a set of clock exercises, each pairing a random starting time with a second
' time, and lets them be edited, shuffled and saved to XML. The property grid settings (task,
' hours range, minute step, seconds, clock faces, diameter) drive three levels of rebuild.
' ExerciseSetGenerate draws new value sets, ExerciseSetUpdate only recomputes solutions and faces,
' and Refresh only re-lays out the existing exercises. In every path, ValueSets is the data, and
' each TimePassagesExercise in Items is built from the value set at the same index. ExerciseIndex
' links the two lists, so CreateExercises must run again whenever ValueSets is replaced or
' reordered.
Imports System.Linq
Imports System.Xml.XPath
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class TimePassages
    Inherits DocData.ExerciseSet

#Region "Dimensioning/Properties"


    ''' <summary>
    ''' Data behind the exercises: one value set per exercise, in display order. CreateExercises
    ''' copies this list's order into Items.
    ''' </summary>
    Private _valueSets As New TCollection(Of TimePassagesValueSet)
    Public ReadOnly Property ValueSets As TCollection(Of TimePassagesValueSet)
        Get
            Return _valueSets
        End Get
    End Property
#Region "General"

    ''' <summary>
    ''' In Mixed mode, GenerateNewData picks a task for each exercise; otherwise every value set
    ''' gets this task.
    ''' </summary>
    Private _task As TimePassagesTaskEnumeration = TimePassagesTaskEnumeration.TimeFuture
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("What time will it be?", "What time was it?", "Mixed")>
    Public Property Task As TimePassagesTaskEnumeration
        Get
            Return _task
        End Get
        Set(value As TimePassagesTaskEnumeration)
            _task = value

        End Set
    End Property

    ''' <summary>
    ''' The grid validator limits this to 0–23. It is the inclusive upper bound for the hour of the
    ''' second time in GetNextTime.
    ''' </summary>
    Private _rangeHigh As Integer = 6
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 23)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value

        End Set
    End Property

    ''' <summary>
    ''' Inclusive lower bound for the second time's hour. GenerateNewData passes it through
    ''' CheckMinValue against RangeHigh before drawing.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 23)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the minute step for both times. For example, Minutes15 gives only 0, 15, 30 or 45
    ''' minutes.
    ''' </summary>
    Private _increments As TimePassagesIncrementEnumeration = TimePassagesIncrementEnumeration.Minute1
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes")>
    Public Property Increments As TimePassagesIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(value As TimePassagesIncrementEnumeration)
            _increments = value
        End Set
    End Property
    ''' <summary>
    ''' Read as a bit set by SelectedClockFaceArray, so several faces can be enabled at once.
    ''' </summary>
    Private _clockFace As TimePassagesClockFaceEnumerations = TimePassagesClockFaceEnumerations.Standard
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Standard", "Minimal", "Roman Numeral", "No Minute Ticks")>
    Public Property ClockFace As TimePassagesClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(value As TimePassagesClockFaceEnumerations)
            _clockFace = value
        End Set
    End Property
    ''' <summary>
    ''' Grid validator range is 50–400. RefreshStructure pushes it to every exercise, so a change
    ''' needs no new data.
    ''' </summary>
    Private _clockDiameter As Integer = 140
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 50, 400)>
    Public Property ClockDiameter As Integer
        Get
            Return _clockDiameter
        End Get
        Set(value As Integer)
            _clockDiameter = value
        End Set
    End Property
    ''' <summary>
    ''' Passed to CalculateSolution and RefreshStructureFormat. A change therefore alters both the
    ''' solutions and their display.
    ''' </summary>
    Private _showSeconds As Boolean

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set(ByVal value As Boolean)
            _showSeconds = value
        End Set
    End Property

#End Region

#End Region

#Region "Methods"
    ''' <summary>
    ''' Appends this set's properties between the base class's initial and final groups. The Tag
    ''' values match the overrides below: Generate-tagged settings need new random times,
    ''' Update-tagged ones (ShowSeconds, ClockFace) re-run SetSolutions and SetOptions, and
    ''' ClockDiameter is tagged Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If
        Dim parent As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propertyEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        parent = GetInitialProperties(propGrid)
        propertyEnum = propGrid.AppendProperty(parent, 3, "Task", Me, "Task", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' Sizes the row to the number of displayed choices so each radio option is visible.
        propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues().Length
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum.Property.Comment = "Sets the task for the exercises."
        ' The low and high hour bounds are separate rows. Their order is only reconciled in
        ' GenerateNewData, not here.
        propertyEnum = propGrid.AppendProperty(parent, 1, "Hours Range High", Me, "RangeHigh", "")
        propertyEnum.Property.Comment = "Sets the high end of the value range. Value range: 0 - 23"
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnum = propGrid.AppendProperty(parent, 1, "Hours Range Low", Me, "RangeLow", "")
        propertyEnum.Property.Comment = "Sets the low end of the value range. Value range: 0 - 23"
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate



        propertyEnum = propGrid.AppendProperty(parent, 3, "Increments", Me, "Increments", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues().Length
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum.Property.Comment = "Sets the increments for the generated time."

        propertyEnum = propGrid.AppendProperty(parent, 2, "Show Seconds", Me, "ShowSeconds", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnum.Property.Comment = "Determines whether seconds are included in the time."

        ' The checkbox feel lets several faces be ticked, which produces the combined bit values
        ' that SelectedClockFaceArray decodes.
        propertyEnum = propGrid.AppendProperty(parent, 2, "Clock Face", Me, "ClockFace", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues().Length
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnum.Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."

        propertyEnum = propGrid.AppendProperty(parent, 5, "Clock Diameter", Me, "ClockDiameter", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        propertyEnum.Property.Comment = "Sets the diameter of the clock in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."
        ' Must come last so the base class's closing properties follow this set's own.
        GetFinalProperties(propGrid)

    End Sub
    ''' <summary>
    ''' No answer bank is used; the answers are drawn clock hands.
    ''' </summary>
    Public Sub New()
        ElementName = "TimePassages"
        Name = "Time Passages"
        Me.Instructions.Text = "Draw the clock hands to show the passage of time."
        Me.HasAnswerBank = False
    End Sub


    ''' <summary>
    ''' Order matters: the value sets must exist before solutions and faces are assigned. The
    ''' exercises and their layout are then rebuilt from those sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        SetOptions()

        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Runs after ReadElement has filled ValueSets. SetOptions is not called, so each value set
    ''' keeps the ClockFace it already has.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        SetSolutions()

        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Keeps the current times and recomputes only solutions and clock faces, so the exercises
    ''' themselves are not rebuilt.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        SetOptions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises random sets. Each set gets up to 21 draws to differ
    ''' from the sets already added. If every draw collides, the last draw is still added and
    ''' DuplicateCount is raised, so the list always ends with exactly NumberOfExercises entries.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim duplicateCounter As Integer
        Dim valueSet As TimePassagesValueSet
        Dim currentHours, nextHour, currentMinutes, nextMinutes, currentSeconds, nextSeconds As Integer
        Dim exerciseTask As TimePassagesTaskEnumeration
        Dim lowRange As Integer = RangeLow
        Dim highRange As Integer = RangeHigh
        ' highRange is not adjusted, so the hour draw uses lowRange as returned by CheckMinValue
        ' with RangeHigh unchanged.
        lowRange = MyMath.Utilities.CheckMinValue(lowRange, highRange)
        ValueSets.Clear()
        DuplicateCount = 0

        For currentExercise As Integer = 0 To NumberOfExercises - 1
            valueSet = New TimePassagesValueSet()
            duplicateCounter = 0
            ' The same valueSet object is overwritten on each attempt. Only its final contents are
            ' added to the list.
            Do
                GetCurrentTime(currentMinutes, currentHours, currentSeconds)
                GetNextTime(nextMinutes, nextHour, nextSeconds, lowRange, highRange)
                ' Next(2) yields 0 or 1, cast straight to the enumeration, so Mixed picks between
                ' the first two task values independently for each exercise.
                If Task = TimePassagesTaskEnumeration.Mixed Then
                    exerciseTask = CType(MyRandom.[Next](2), TimePassagesTaskEnumeration)
                Else
                    exerciseTask = Task

                End If

                valueSet.CurrentSeconds = currentSeconds
                valueSet.CurrentMinutes = currentMinutes
                valueSet.CurrentHours = currentHours
                valueSet.NextSeconds = nextSeconds
                valueSet.NextMinutes = nextMinutes
                valueSet.NextHours = nextHour
                valueSet.Task = exerciseTask
                If Not IsDuplicate(valueSet) Then
                    Exit Do
                Else
                    ' Only the last attempt (counter 20) counts a duplicate. A collision there
                    ' means all 21 draws matched an existing set.
                    If duplicateCounter = 20 Then
                        DuplicateCount += 1

                    End If
                End If
                duplicateCounter += 1
            Loop While duplicateCounter <= 20
            ValueSets.Add(valueSet)
        Next
        ' ShowDuplicates is only switched on here and is left as it was when no duplicates occur.
        If DuplicateCount > 0 Then
            ShowDuplicates = True

        End If
    End Sub

    ''' <summary>
    ''' Compares only the hours and minutes of both times. Two sets that differ only in seconds or
    ''' task are treated as duplicates.
    ''' </summary>
    Private Function IsDuplicate(valueSet As TimePassagesValueSet) As Boolean


        For index As Integer = 0 To ValueSets.Count - 1
            If ValueSets(index).CurrentHours = valueSet.CurrentHours AndAlso ValueSets(index).CurrentMinutes = valueSet.CurrentMinutes AndAlso ValueSets(index).NextMinutes = valueSet.NextMinutes AndAlso ValueSets(index).NextHours = valueSet.NextHours Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Picks the starting time. Minutes are a random multiple of the chosen step below 60. For
    ''' example, Minutes10 uses Next(6) * 10, giving 0 to 50.
    ''' </summary>
    Private Sub GetCurrentTime(ByRef currentMinutes As Integer, ByRef currenthour As Integer, ByRef currentSeconds As Integer)
        currentSeconds = MyRandom.[Next](60)
        Select Case Increments
            Case TimePassagesIncrementEnumeration.Minute1
                currentMinutes = MyRandom.[Next](60)

            Case TimePassagesIncrementEnumeration.Minutes5
                currentMinutes = MyRandom.[Next](12) * 5

            Case TimePassagesIncrementEnumeration.Minutes10
                currentMinutes = MyRandom.[Next](6) * 10

            Case TimePassagesIncrementEnumeration.Minutes15
                currentMinutes = MyRandom.[Next](4) * 15

            Case TimePassagesIncrementEnumeration.Minutes30
                currentMinutes = MyRandom.[Next](2) * 30

            Case TimePassagesIncrementEnumeration.Minutes60
                currentMinutes = 0
            Case Else

                Exit Select
        End Select
        ' Unlike the second time, the starting hour ignores the configured range and is always
        ' drawn with bounds 1 and 13.
        currenthour = MyRandom.Next(1, 13)
    End Sub

    ''' <summary>
    ''' Same minute and second rules as GetCurrentTime, but the hour comes from the caller's range.
    ''' </summary>
    Private Sub GetNextTime(ByRef nextMinutes As Integer, ByRef nextHour As Integer, ByRef nextSeconds As Integer, rangeLow As Integer, rangeHigh As Integer)
        nextSeconds = MyRandom.[Next](60)
        Select Case Increments
            Case TimePassagesIncrementEnumeration.Minute1
                nextMinutes = MyRandom.[Next](60)

            Case TimePassagesIncrementEnumeration.Minutes5
                nextMinutes = MyRandom.[Next](12) * 5

            Case TimePassagesIncrementEnumeration.Minutes10
                nextMinutes = MyRandom.[Next](6) * 10

            Case TimePassagesIncrementEnumeration.Minutes15
                nextMinutes = MyRandom.[Next](4) * 15

            Case TimePassagesIncrementEnumeration.Minutes30
                nextMinutes = MyRandom.[Next](2) * 30

            Case TimePassagesIncrementEnumeration.Minutes60
                nextMinutes = 0
            Case Else

                Exit Select
        End Select
        ' The +1 lets rangeHigh itself be drawn with an exclusive upper bound. For example, a
        ' range of 1 to 6 calls Next(1, 7).
        nextHour = MyRandom.Next(rangeLow, rangeHigh + 1)

    End Sub
    ''' <summary>
    ''' Solutions depend on ShowSeconds, so this runs on generate, update and open alike.
    ''' </summary>
    Private Sub SetSolutions()


        For Each valueSet As TimePassagesValueSet In Me.ValueSets
            valueSet.CalculateSolution(ShowSeconds)
        Next
    End Sub

    ''' <summary>
    ''' Each value set gets one face, chosen at random from those enabled. SelectedClockFaceArray
    ''' never returns an empty list, so Next(Count) always has at least one choice.
    ''' </summary>
    Private Sub SetOptions()
        Dim clockFaceVariables As New ArrayList
        Dim faceIndex As Integer
        Dim choiceIndex As Integer

        clockFaceVariables = SelectedClockFaceArray()
        For Each valueset As TimePassagesValueSet In Me.ValueSets
            choiceIndex = MyRandom.[Next](clockFaceVariables.Count)
            faceIndex = CInt(clockFaceVariables(choiceIndex))

            valueset.ClockFace = faceIndex
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch so that each exercise's ExerciseIndex equals its value set's
    ''' position.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim timeExercise As TimePassagesExercise
        For index As Integer = 0 To Me.ValueSets.Count - 1
            timeExercise = New TimePassagesExercise(Me.ValueSets(index))
            timeExercise.ExerciseIndex = index
            Me.Items.Add(timeExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim currentExercise As Exercise
        For Each currentItem As Item In Me.Items
            currentExercise = DirectCast(currentItem, Exercise)

            currentExercise.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Pushes the current diameter, fonts, colours and ShowSeconds to each exercise.
    ''' CalculateDimensions runs last so it measures with those values.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim timeExercise As TimePassagesExercise
        For Each currentItem As Item In Me.Items
            timeExercise = DirectCast(currentItem, TimePassagesExercise)
            timeExercise.SetClockDiameter(Me.ClockDiameter)
            timeExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, ShowSeconds)
            timeExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            timeExercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Maps the ClockFace bits to face indices: bit value 1 to face 0, 2 to face 1, 4 to face 2,
    ''' and 8 to face 3. For example, a ClockFace of 6 yields faces 1 and 2, and 15 yields all four.
    ''' </summary>
    Private Function SelectedClockFaceArray() As ArrayList
        Dim clockFaceArray As New ArrayList
        Select Case CType(ClockFace, Integer)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                clockFaceArray.Add(0)
        End Select
        Select Case CType(ClockFace, Integer)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                clockFaceArray.Add(1)
        End Select
        Select Case CType(ClockFace, Integer)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                clockFaceArray.Add(2)
        End Select
        Select Case CType(ClockFace, Integer)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                clockFaceArray.Add(3)
        End Select
        ' When no bit is set, the standard face 0 is used, as the grid comment promises.
        If clockFaceArray.Count = 0 Then
            clockFaceArray.Add(0)
        End If
        Return clockFaceArray
    End Function


    ''' <summary>
    ''' Reorders the value sets by a random permutation of their indices, then rebuilds the
    ''' exercises so their ExerciseIndex matches the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledValueSets As New TCollection(Of TimePassagesValueSet)()
        Dim scrambledExercises As New Items.ItemCollection()
        Dim scrambledIndices As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For index As Integer = 0 To Me.ValueSets.Count - 1
            scrambledValueSets.Add(CType(Me.ValueSets(scrambledIndices(index)).Clone(), TimePassagesValueSet))
            scrambledExercises.Add(DirectCast(Me.Items(scrambledIndices(index)).Clone(), Exercise))
        Next

        ' The originals are cleared only after the scrambled copies are complete, because the
        ' permutation reads from the old list.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As TimePassagesValueSet In scrambledValueSets
            Me.ValueSets.Add(CType(valueSet.Clone(), TimePassagesValueSet))
        Next
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub
    ''' <summary>
    ''' Writes the outer element, then the General properties, then base content, then a ValueSets
    ''' container with one entry per set. ReadElement reads the same parts in this order under the
    ''' same namespace.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As TimePassagesValueSet In Me.ValueSets


            writer = valueSet.WriteXml(writer)
        Next

        ' The first end closes ValueSets and the second closes the outer element.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes only the settings without value sets, so ReadOptions restores options but no
    ''' exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer

    End Function
    ''' <summary>
    ''' Restores settings and base content. It then finds the first ValueSets descendant and builds
    ''' one value set from the child elements of each entry, appending them to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator1.Count > 0 Then
            Do While iterator1.MoveNext()
                Dim valueSet As New TimePassagesValueSet()
                Dim iterator2 As XPathNodeIterator = iterator1.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iterator2)
                Me.ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)


    End Sub
    ''' <summary>
    ''' Only TimePassagesExercise items are editable. When the edit is accepted, the answer bank
    ''' entry at the exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim _exercise As TimePassagesExercise = TryCast(item, TimePassagesExercise)
                If _exercise IsNot Nothing Then
                    If _exercise.Edit() Then
                        Me.AnswerBank.ChangeAnswerBank(_exercise.ExerciseIndex, _exercise.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone would share the value set list, so it is replaced with a cloned collection
    ''' before the base Clone overload copies the rest.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim exerciseSet As TimePassages = DirectCast(MemberwiseClone(), TimePassages)
        exerciseSet._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of TimePassagesValueSet))
        exerciseSet = CType(Clone(exerciseSet), TimePassages)
        Return exerciseSet
    End Function

#End Region

End Class
