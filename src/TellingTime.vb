' Builds a worksheet of clock exercises from randomly generated times, and keeps them in step with
' the property grid and the saved XML. ExerciseSetGenerate makes fresh times, assigns each one a
' clock face, clock type and conversion direction, then builds one TellingTimeExercise per value
' set. Opening a file skips generation and only rebuilds the exercises from the loaded value sets.
' ValueSets is the data that is saved and shuffled, and Items is always rebuilt from it, in the
' same order and with matching exercise indexes. RefreshStructure pushes diameter, fonts and
' colours into the exercises and must follow any rebuild before they are measured.
Imports System.Xml.XPath

''' <summary>
''' Represents the TellingTime exercise set.
''' </summary>
Public Class TellingTime
    Inherits DocData.ExerciseSet

#Region "Declarations"
    ''' <summary>
    ''' Saved and shuffled data; CreateExercises turns it into Items one to one.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of TellingTimeValueSet)
    Private _conversion As TellingTimeConversionEnumeration = TellingTimeConversionEnumeration.AnalogToDigital
    Private _increments As TellingTimeIncrementEnumeration = TellingTimeIncrementEnumeration.Minute1
    Private _clockType As TimeClockEnumeration = TimeClockEnumeration.Hour12
    Private _format24Hour As TimeFormat24HourEnumeration = TimeFormat24HourEnumeration.Colon
    Private _clockFace As TellingTimeClockFaceEnumerations = TellingTimeClockFaceEnumerations.Standard
    ''' <summary>
    ''' Used both as the analog clock diameter and as the digital box width in RefreshStructure. The
    ''' grid limits it to 50–400.
    ''' </summary>
    Private _clockDiameter As Integer = 140
    Private _showSeconds As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' Read-only so callers can change the contents but not swap the collection. Clone replaces the
    ''' field directly instead.
    ''' </summary>
    Public Overloads ReadOnly Property ValueSets() As MyCollections.TCollection(Of TellingTimeValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Digital to Analog", "Analog to Digital", "Mixed")> _
    Public Property Conversion() As TellingTimeConversionEnumeration
        Get
            Return _conversion
        End Get
        Set(ByVal value As TellingTimeConversionEnumeration)
            _conversion = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes")> _
    Public Property Increments() As TellingTimeIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal value As TellingTimeIncrementEnumeration)
            _increments = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("12 Hour", "24 Hour")> _
    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("12:00", "1200")> _
    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Standard", "Minimal", "Roman Numeral", "No Minute Ticks")> _
    Public Property ClockFace() As TellingTimeClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(ByVal value As TellingTimeClockFaceEnumerations)
            _clockFace = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 50, 400)> _
    Public Property ClockDiameter() As Integer
        Get
            Return _clockDiameter
        End Get
        Set(ByVal value As Integer)
            _clockDiameter = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set(ByVal value As Boolean)
            _showSeconds = value
        End Set
    End Property
#End Region

#Region "Base Methods"
    ''' <summary>
    ''' Adds the appropriate properties for an exercise or an exercise set to the property grid.
    ''' </summary>
    ''' <remarks>This subroutine is called whenever an exercise or an exercise set
    ''' is selected.</remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        'Declarations
        Dim currentEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Get initial properties
        currentEnum = GetInitialProperties(propGrid)

        'get specific properties
        propEnum = propGrid.AppendProperty(currentEnum, 3, "Conversion", Me, "Conversion", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The row height grows with the number of choices, so each radio button gets its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        ' Conversion, 24-hour format and Clock Face are read only by SetOptions, so changing them
        ' does not require new times.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the direction for time conversion."

        propEnum = propGrid.AppendProperty(currentEnum, 3, "Increments", Me, "Increments", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        ' Increments and Clock Type carry the generate tag because they change which times
        ' GenerateNewData can produce: the minute step and the hour range.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the increments for the generated time."

        propEnum = propGrid.AppendProperty(currentEnum, 2, "Show Seconds", Me, "ShowSeconds", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Seconds only affect formatting, which RefreshStructure passes to each exercise, so the
        ' data is left alone.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines whether seconds are included in the time."

        propEnum = propGrid.AppendProperty(currentEnum, 3, "Clock Type", Me, "ClockType", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the clock type."

        propEnum = propGrid.AppendProperty(currentEnum, 3, "24 Hour Clock Format", Me, "Format24Hour", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the the format for 24 hour time."

        propEnum = propGrid.AppendProperty(currentEnum, 2, "Clock Face", Me, "ClockFace", "")
        ' The checkbox grid stores the ticked faces as a combined number from 1 to 15, which
        ' SelectedClockFaceArray decodes.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."

        propEnum = propGrid.AppendProperty(currentEnum, 5, "Clock Diameter", Me, "ClockDiameter", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the diameter of the clock in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."


        'Get Final properties
        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        ' ElementName is the XML element that WriteElement opens for this set.
        ElementName = "TellingTime"
        Name = "Telling Time"
        Instructions.Text = "Show the time for each clock."
        HasAnswerBank = False
    End Sub

    ''' <summary>
    ''' Prepares items for user interaction.
    ''' </summary>
    ''' <remarks>This sub adds the defaults structures and contents for
    '''   for each item and exercise.</remarks>
    Public Overloads Overrides Sub ExerciseSetGenerate()
        ' The order is required. SetOptions fills fields on value sets that GenerateNewData has
        ' just made, CreateExercises builds items from those finished sets, and CreateStructure
        ' works on the items CreateExercises produced.
        GenerateNewData()
        SetOptions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overloads Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' No GenerateNewData or SetOptions here, so the times and options read by ReadElement are
        ' kept. RefreshStructure then applies diameter, fonts and colours before the base setup
        ' runs.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
        ' Re-rolls clock faces and Mixed conversions on the existing value sets without changing
        ' their times.
        SetOptions()
    End Sub

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

#End Region

#Region "Shuffle"

    ''' <summary>
    ''' Generates new data.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Declarations
        Dim minutes As Integer
        Dim hour As Integer
        Dim seconds As Integer

        Dim tries As Integer
        Dim valueSet As TellingTimeValueSet

        'Initialize
        ValueSets.Clear()
        ' DuplicateCount is reset each run, but ShowDuplicates is only ever set to True here,
        ' never cleared.
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            valueSet = New TellingTimeValueSet
            tries = 0
            'Check for duplicates
            Do
                ' Seconds are always random from 0 to 59. Only minutes follow the chosen step.
                seconds = MyRandom.Next(60)

                ' Each step draws an index and multiplies it: for Minutes5, Next(12) gives 0–11,
                ' so minutes are 0, 5, … 55. Minutes60 always gives 0.
                Select Case Increments
                    Case TellingTimeIncrementEnumeration.Minute1
                        minutes = MyRandom.Next(60)
                    Case TellingTimeIncrementEnumeration.Minutes5
                        minutes = MyRandom.Next(12) * 5
                    Case TellingTimeIncrementEnumeration.Minutes10
                        minutes = MyRandom.Next(6) * 10
                    Case TellingTimeIncrementEnumeration.Minutes15
                        minutes = MyRandom.Next(4) * 15
                    Case TellingTimeIncrementEnumeration.Minutes30
                        minutes = MyRandom.Next(2) * 30
                    Case TellingTimeIncrementEnumeration.Minutes60
                        minutes = 0
                End Select

                ' The upper bound of Random.Next is exclusive, giving hours 0–23 on a 24-hour
                ' clock and 1–12 on a 12-hour clock.
                If ClockType = TimeClockEnumeration.Hour24 Then
                    hour = MyRandom.Next(0, 24)
                Else
                    hour = MyRandom.Next(1, 13)
                End If

                valueSet.Minutes = minutes
                valueSet.Hour = hour
                valueSet.Seconds = seconds

                ' A candidate is retried while its hour and minute match an earlier set; seconds
                ' are ignored. It takes up to 21 attempts. On the last one DuplicateCount rises
                ' once and the duplicate is kept. With 60-minute steps on a 12-hour clock only 12
                ' distinct times exist, so 15 exercises give a DuplicateCount of 3.
                If Not IsDuplicate(valueSet) Then
                    Exit Do
                Else
                    ' Count a duplicate only after 20 tries to generate a non-duplicate
                    If tries = 20 Then DuplicateCount += 1
                    tries += 1
                    If tries > 20 Then Exit Do
                End If
            Loop

            ' The same object was overwritten on each retry, so the last generated time is what
            ' gets added.
            ValueSets.Add(valueSet)
        Next

        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Checks whether a value set is a duplicate.
    ''' </summary>
    ''' <remarks>Hour and Minute Combination.</remarks>
    Private Function IsDuplicate(ByVal valueSet As TellingTimeValueSet) As Boolean
        ' Scans only the sets accepted so far; the candidate is not yet in ValueSets, so it never
        ' matches itself.
        For i As Integer = 0 To ValueSets.Count - 1

            If ValueSets(i).Hour = valueSet.Hour Then
                If ValueSets(i).Minutes = valueSet.Minutes Then
                    Return True
                End If
            End If

        Next

        Return False
    End Function


    ''' <summary>
    ''' Sets the options for each exercise in the exercise set, ensuring that each clock face style is represented equally.
    ''' </summary>
    Private Sub SetOptions()
        'Declarations
        Dim selectedClockFaces As ArrayList
        Dim selectedIndex As Integer
        Dim selectionNumber As Integer
        Dim conversionIndex As Integer

        'Load selected Clock Faces into an ArrayList
        selectedClockFaces = SelectedClockFaceArray()

        Dim randomSelectionOrder As ArrayList
        ' Both lists are indexed below without checks. The returned list must hold at least one
        ' entry per value set, and each entry must be a valid index into selectedClockFaces.
        randomSelectionOrder = MyMath.Utilities.GetRandomIndexArray(selectedClockFaces.Count, ValueSets.Count)

        ' Starts at 0 and advances once per value set, pairing each set with its own entry in
        ' randomSelectionOrder.
        Dim j As Integer

        For Each valueSet As TellingTimeValueSet In ValueSets
            selectedIndex = CInt(randomSelectionOrder(j))
            selectionNumber = CInt(selectedClockFaces(selectedIndex))
            ' Stores a face code from 0 to 3: Standard, Minimal, Roman Numeral or No minute ticks,
            ' as listed in SelectedClockFaceArray.
            valueSet.ClockFace = selectionNumber

            valueSet.ClockType = ClockType
            valueSet.Format24Hour = Format24Hour

            ' Code 0 means digital to analog and code 1 means analog to digital. Mixed draws 0 or
            ' 1 separately for each exercise. Any other Conversion leaves the set's previous
            ' value.
            Select Case Conversion
                Case TellingTimeConversionEnumeration.DigitalToAnalog
                    valueSet.Conversion = 0
                Case TellingTimeConversionEnumeration.AnalogToDigital
                    valueSet.Conversion = 1
                Case TellingTimeConversionEnumeration.Mixed
                    conversionIndex = MyRandom.Next(2)
                    valueSet.Conversion = conversionIndex
            End Select

            j += 1
        Next
    End Sub

#End Region

#Region "Generate Structure"

    ''' <summary>
    ''' Creates the exercises.
    ''' </summary>
    ''' <remarks>This sub is called when a new worksheet is required and
    ''' immediately after the worksheet is opened from a file.  This procedure
    ''' is called before CreateStructure.</remarks>
    Public Sub CreateExercises()
        Dim exercise As TellingTimeExercise

        'Remove old items, if any
        Items.Clear()

        'Create an exercise for every value set
        For i As Integer = 0 To ValueSets.Count - 1
            ' The exercise index equals the position in ValueSets; EditItem uses it to update the
            ' matching answer-bank entry.
            exercise = New TellingTimeExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub


    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' Each item is cast to TellingTimeExercise, so Items must hold only those, which
        ' CreateExercises ensures.
        For Each exercise As TellingTimeExercise In Items
            exercise.AnalogClock.Diameter = ClockDiameter
            ' The digital box is as wide as the analog clock. CalculateDimensions runs last
            ' because it depends on these sizes and the formatting just set.
            exercise.DigitalClock.Width = ClockDiameter
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ShowSeconds)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
    End Sub

    Private Function SelectedClockFaceArray() As ArrayList
        Dim questionArray As New ArrayList

        ' ClockFace works as bit flags: 1 Standard, 2 Minimal, 4 Roman Numeral, 8 No minute ticks.
        ' Each case lists the face codes of its set bits, so 13 (8+4+1) gives 0, 2 and 3.
        Select Case ClockFace
            Case 1 'Standard only
                questionArray.Add(0)
            Case 2 'Minimal only
                questionArray.Add(1)
            Case 3 'Standard and Minimal only
                questionArray.Add(0)
                questionArray.Add(1)
            Case 4 'Roman Numeral only
                questionArray.Add(2)
            Case 5 'Standard and Roman Numeral only
                questionArray.Add(0)
                questionArray.Add(2)
            Case 6 'Minimal and Roman Numeral only
                questionArray.Add(1)
                questionArray.Add(2)
            Case 7 'Standard, Minimal and Roman Numeral only
                questionArray.Add(0)
                questionArray.Add(1)
                questionArray.Add(2)
            Case 8 'No minute ticks
                questionArray.Add(3)
            Case 9 'Standard and No minute ticks
                questionArray.Add(0)
                questionArray.Add(3)
            Case 10 'Minimal and No minute ticks
                questionArray.Add(1)
                questionArray.Add(3)
            Case 11 'Standard, Minimal and No minute ticks
                questionArray.Add(0)
                questionArray.Add(1)
                questionArray.Add(3)
            Case 12 'Roman Numeral and No minute ticks
                questionArray.Add(2)
                questionArray.Add(3)
            Case 13 'Standard, Roman Numeral and No minute ticks
                questionArray.Add(0)
                questionArray.Add(2)
                questionArray.Add(3)
            Case 14 ' Minimal, Roman Numeral and No minute ticks
                questionArray.Add(1)
                questionArray.Add(2)
                questionArray.Add(3)
            Case 15 ' Standard, Minimal, Roman Numeral and No minute ticks
                questionArray.Add(0)
                questionArray.Add(1)
                questionArray.Add(2)
                questionArray.Add(3)
        End Select

        ' A value of 0 or above 15 selects nothing, so the standard face is used, as the grid
        ' comment promises.
        If questionArray.Count = 0 Then
            questionArray.Add(0)
        End If

        Return questionArray
    End Function
#End Region

#Region "Inheritance"

    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New MyCollections.TCollection(Of TellingTimeValueSet)
        Dim shuffledItems As New Items.ItemCollection
        ' A reordering of 0 to Count−1. Each entry is used as an index into ValueSets and Items.
        Dim randomness As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(CType(ValueSets(randomness(i)).Clone, TellingTimeValueSet))
            shuffledItems.Add(CType(Items(randomness(i)).Clone, Items.Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueset As TellingTimeValueSet In shuffledValueSets
            ' ValueSets is refilled in the shuffled order. The items are then rebuilt from it, so
            ' exercise indexes are renumbered to the new positions.
            ValueSets.Add(CType(valueset.Clone, TellingTimeValueSet))
        Next

        CreateExercises()
        CreateStructure()

    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' Layout: the set element, its General properties, the base content, then a ValueSets
        ' element holding one child per value set. ReadElement expects this order.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        'Write Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As TellingTimeValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'end ValueSets
        writer.WriteEndElement() 'end ElementName

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Options carry only the properties and base options, with no value sets.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            Dim valueSetIterator As XPathNodeIterator
            Dim childIterator As XPathNodeIterator
            Dim valueSet As TellingTimeValueSet

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Finds the first ValueSets element at or below the current node, then walks its child
            ' elements, one per value set.
            valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext()

                    valueSet = New TellingTimeValueSet
                    ' Each value set element's children are passed on; TellingTimeValueSet.ReadXml
                    ' reads them in its own layout.
                    childIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(childIterator)

                    ' Appends without clearing, so reading into a set that already holds value
                    ' sets adds to them.
                    ValueSets.Add(valueSet)
                Loop
            End If

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub


    ''' <summary>
    ''' Edits an item.
    ''' </summary>
    ''' <returns>True on OK and false on Cancel.</returns>
    ''' <remarks>
    ''' We check type here because we don't have to show an edit form
    ''' for every type of exercise or item.  This prevents a double-click
    ''' on a common exercise set item from trying to launch an edit box.
    ''' </remarks>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        'Declarations
        Dim timeExercise As TellingTimeExercise

        'check nothing
        If item Is Nothing Then
            Return False
        End If

        ' Only exercise items open an editor. On OK, the answer-bank entry at that exercise's
        ' index is replaced with its new formatted solution.
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            timeExercise = TryCast(item, TellingTimeExercise)
            If timeExercise IsNot Nothing Then
                If timeExercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(timeExercise.ExerciseIndex, timeExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim clonedSet As TellingTime

        clonedSet = CType(MemberwiseClone(), TellingTime)

        ' The copy gets its own cloned collection rather than sharing this set's. The base Clone
        ' then completes the shared base-class state on the same object.
        clonedSet._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of TellingTimeValueSet))

        clonedSet = CType(MyBase.Clone(clonedSet), TellingTime)

        Return clonedSet
    End Function

#End Region

End Class
