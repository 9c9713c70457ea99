Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of make-a-sum exercises: a first addend and a sum are given and the student finds the
''' addend that makes the sum. Each group holds the first addend (index 0) and the missing one
''' (index 1); their total is the sum shown.
''' </summary>
Public Class MakeSum
    Inherits DocData.ExerciseSet

#Region "Properties"

    ''' <summary>
    ''' Holds the generated number groups: GenerateNewData refills it, ReadElement loads it from a
    ''' file, and CreateExercises makes one exercise per group.
    ''' </summary>
    Public Property NumberSet As New MyMath.NumberSet

    Public Property FirstAddend As New MakeFirstAddendProperties

    Public Property Sum As New MakeSumProperties

#End Region

#Region "Construction"

    ''' <summary>
    ''' ElementName also names the XML element that WriteElement writes; HasAnswerBank is why
    ''' EditItem updates the answer bank.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "MakeSum"
        Me.Name = "Make a Sum"
        Me.Instructions.Text = "Find the missing number that makes each sum."
        Me.HasAnswerBank = True
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' The radio-button height multiplier gives one row per orientation choice, so every choice is
    ''' shown. Orientation carries the ExerciseSetUpdate tag, while the first-addend and sum
    ''' settings get theirs through their own GetProperties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(category, 3, "Exercise Orientation", Me, "Orientation")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the exercise orientation."
        Me.FirstAddend.GetProperties(propGrid, category, "First Addend")
        Me.Sum.GetProperties(propGrid, category, "Sum")
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Order matters: new numbers, then the format of each number, then one exercise per group,
    ''' then each exercise's layout, and the base class last. ExerciseSetUpdate below skips only
    ''' GenerateNewData, so it keeps the current numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        SetFormatting()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Generation is skipped here because the numbers were read from the file; RefreshStructure
    ''' also runs, since the exercises are new and have no fonts or sizes yet.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetFormatting()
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
    ''' The first addend and the sum are drawn from their ranges; when the sum comes out below the
    ''' first addend the two change places, so the missing addend is never negative. A pair
    ''' already in the set is drawn again, up to 1,000 times; then it is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' The lambda turns each drawn pair (first, total) into the group's two numbers: the
        ' smaller one, then the gap. Example: 3 and 10 give {3, 7}; 7 and 4 give {4, 3}, so the
        ' sum shown is 7. The call returns how many duplicates were kept.
        Me.DuplicateCount = Me.NumberSet.GenerateNumberPairs(Me.NumberOfExercises, Me.FirstAddend.RangeLow, Me.FirstAddend.RangeHigh, Me.FirstAddend.Distribution, Me.Sum.RangeLow, Me.Sum.RangeHigh, Me.Sum.Distribution,
                                                             Function(first, total) New Long() {Math.Min(first, total), Math.Abs(total - first)})
        ' A run with no duplicates leaves ShowDuplicates as it was.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    Public Sub SetFormatting()
        For Each group As MyMath.NumberGroup In Me.NumberSet.Groups
            group.VerticalOrientation = (Me.Orientation = Enumerations.OrientationEnumeration.Vertical)
            For Each number As MyMath.Number In group.Numbers
                ' ModifiedValue is copied from GeneratedValue on every pass, so formatting again
                ' starts from the drawn number each time.
                number.ModifiedValue = CDec(number.GeneratedValue)
                number.DecimalPadding = True
                number.Currency = False
                number.SetDecimalFormatting()
            Next
        Next
    End Sub

    Public Sub CreateExercises()
        ' Cleared first so repeated calls do not pile up exercises; ExerciseIndex ties each
        ' exercise to its group and to its place in the answer bank, which EditItem uses.
        Me.Items.Clear()
        For index As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim myExercise As New MakeSumExercise(Me.NumberSet.Groups(index))
            myExercise.CalculateSolution()
            myExercise.ExerciseIndex = index
            Me.Items.Add(myExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Me.Items
            exercise.CreateStructure(Me.Orientation)
        Next
    End Sub

    Public Sub RefreshStructure()
        For Each exercise As MakeSumExercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        ' Two passes: first the widest answer label over all exercises, then every exercise gets
        ' that width, so the answer lines match across the sheet.
        Dim maxWidth As Integer
        For Each exercise As Items.Exercise In Me.Items
            maxWidth = Math.Max(maxWidth, exercise.AcquireAnswerLabelWidth())
        Next
        For Each exercise As Items.Exercise In Me.Items
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
        ' Sizes come last because they depend on the fonts and the answer line width set above.
        For Each exercise As MakeSumExercise In Me.Items
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim myExercise As MakeSumExercise = TryCast(item, MakeSumExercise)
        ' Only exercises of this kind are edited; False means nothing changed. After an edit, the
        ' answer bank entry at the exercise's index gets its new solution.
        If myExercise Is Nothing OrElse item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        If Not myExercise.Edit() Then Return False
        Me.AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.AcquireFormattedSolution())
        Return True
    End Function

#End Region

#Region "XML"

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Writes the options in their General, FirstAddend and Sum sections, then the base
        ' content, then an Exercises element with each exercise's XML. ReadElement reads back the
        ' options and the number groups, and CreateExercises builds the exercises from those
        ' groups.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.FirstAddend, "FirstAddend")
        XmlUtilities.WriteProperties(writer, Me.Sum, "Sum")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each myExercise As MakeSumExercise In Me.Items
            writer = myExercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' The same option sections as WriteElement, but without the exercises, so settings can be
    ''' saved apart from the numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.FirstAddend, "FirstAddend")
        XmlUtilities.WriteProperties(writer, Me.Sum, "Sum")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ' Options are read before the number groups.
        ReadOptions(iterator)
        Me.NumberSet.ReadGroups(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.FirstAddend, "FirstAddend")
        XmlUtilities.ReadProperties(iterator, Me.Sum, "Sum")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "ICloneable"

    Public Overrides Function Clone() As Object
        ' A MemberwiseClone would share the number set and both property objects, so each is
        ' cloned to give the copy its own; the copy is then passed to the Clone overload that
        ' takes it as an argument.
        Dim myMakeSum As MakeSum = DirectCast(Me.MemberwiseClone(), MakeSum)
        myMakeSum.NumberSet = DirectCast(Me.NumberSet.Clone(), MyMath.NumberSet)
        myMakeSum.FirstAddend = DirectCast(Me.FirstAddend.Clone(), MakeFirstAddendProperties)
        myMakeSum.Sum = DirectCast(Me.Sum.Clone(), MakeSumProperties)
        Return DirectCast(Clone(myMakeSum), MakeSum)
    End Function

#End Region

End Class
