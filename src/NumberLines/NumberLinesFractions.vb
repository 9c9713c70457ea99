' Builds number line exercises whose points are fractions, and lets the user configure them in a
' property grid. GenerateNewData fills ValueSets with one randomly drawn value set per exercise.
' CreateExercises wraps each value set in a NumberLinesFractionsExercise, and CreateStructure has
' each exercise build its number line. RefreshStructure then pushes fonts, colors and line options
' down to each exercise and recalculates its size. Only the set's properties and its value sets
' are written to XML; after a file is opened, SetupAfterOpen rebuilds the points, exercises and
' structure from the value sets it read.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace NumberLines
Public Class NumberLinesFractions
    Inherits DocData.ExerciseSet

#Region " Private Variables "
    ''' <summary>
    ''' Backing field for LineFont; the LineFont setter also keeps EditLineFont in step with it.
    ''' </summary>
    Private _lineFont As Font
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' One value set per exercise, in exercise order; CreateExercises gives each exercise the index
    ''' of its value set, and the answer bank uses that index.
    ''' </summary>
    Public ReadOnly Property ValueSets As New MyCollections.TCollection(Of NumberLinesFractionsValueSet)

    ''' <summary>
    ''' The default "8|10" is passed unchanged to GetRandomIntegerArray in GenerateNewData, which
    ''' supplies the pool each exercise's denominator is drawn from.
    ''' </summary>
    <Browsable(True),
     TypeConverter((GetType(Properties.TypeConverters.ConverterGeneric))),
     Editor(GetType(Properties.Editors.EditorFractions), GetType(Drawing.Design.UITypeEditor))>
    Public Property Denominators As String = "8|10"

    ''' <summary>
    ''' The validator's range of 2 to 11 matches the "Valid values" text that GetProperties shows
    ''' for this row.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 11)>
    Public Property NumberOfPointsLow As Integer = 3

    ''' <summary>
    ''' Upper end of the range drawn from; GenerateNewData includes this value by passing it plus
    ''' one to MyRandom.Next.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 11)>
    Public Property NumberOfPointsHigh As Integer = 3

    ''' <summary>
    ''' The validator's range of -99 to 99 matches the "Valid values" text shown in the grid.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property StartPointLow As Integer = 0

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property StartPointHigh As Integer = 0

    ''' <summary>
    ''' Copied as is into every value set that GenerateNewData creates.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("First and Last", "Random 2", "Random 3", "Random 4")>
    Public Property DisplayedValues As DisplayedValuesEnumeration = DisplayedValuesEnumeration.FirstLast

    ''' <summary>
    ''' Turned into a point count by GetNumberOfPlacementPoints before it is stored in each value
    ''' set.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Two", "Four", "Five", "Six", "Eight", "Ten")>
    Public Property NumberOfPlacementPoints As NumberOfPlacementPointsEnumeration = NumberOfPlacementPointsEnumeration.Four

    ''' <summary>
    ''' Tagged Refresh in the grid, so changing it only restyles the existing lines through
    ''' RefreshStructure and does not draw new values.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property ShowPlacementPoints As Boolean

    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), ForceEditor()>
    Public Property LineColor As Color = System.Drawing.Color.Black

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
    Public Property LineWidth As Integer = 1

    ''' <summary>
    ''' The grid's "Line Labels Font" row is bound to this string rather than to LineFont. The
    ''' LineFont setter writes it as name, size and style, for example "Arial, 12, Bold".
    ''' </summary>
    Public Property EditLineFont As String = String.Empty

    <Browsable(True)>
    Public Property LineFont As Font
        Set(value As Font)
            _lineFont = value
            ' A Nothing font clears the display text instead of throwing on the member access.
            If _lineFont IsNot Nothing Then
                EditLineFont = _lineFont.Name & ", " & _lineFont.Size & ", " & _lineFont.Style.ToString()
            Else
                EditLineFont = String.Empty
            End If
        End Set
        Get
            Return _lineFont
        End Get
    End Property

    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), ForceEditor()>
    Public Property LineFontColor As Color = System.Drawing.Color.DimGray
#End Region


#Region " Public Methods "
    ''' <summary>
    ''' Adds this set's rows to the grid between the shared initial and final rows. Rows tagged
    ''' ExerciseSetGenerate are ones whose change calls for new random data; rows tagged Refresh
    ''' only affect formatting.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As PropertyEnumerator = Nothing
        Dim subEnum As PropertyEnumerator = Nothing
        Dim childEnum As PropertyEnumerator = Nothing
        Dim numericRange As String = String.Empty

        'Get the properties that are needed for all exercise sets
        propEnum = GetInitialProperties(propGrid)

        'Fractions
        subEnum = propGrid.AppendProperty(propEnum, PropertyItemType.List, "Fractions", Me, "Denominators", "")
        ' Tagging the row ExerciseSetGenerate marks a new denominator list as needing freshly
        ' drawn exercises.
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum.Property.Comment = "Sets the possible fractional values."

        'Placement Points
        subEnum = propGrid.AppendProperty(propEnum, PropertyItemType.RadioButtonList, "Number of Placement Points", Me, "NumberOfPlacementPoints", "")
        subEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives the row one line of height per radio option, so the six placement point choices
        ' get six times the normal height.
        subEnum.Property.HeightMultiplier = subEnum.Property.Value.GetDisplayedValues.Length
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum.Property.Comment = "Sets the number of points and corresponding point values that are to be placed on the number line."

        ' Tagged Refresh because showing or hiding the placement points does not change the drawn
        ' values.
        subEnum = propGrid.AppendProperty(propEnum, PropertyItemType.CheckBox, "Show Hidden Placement Points", Me, "ShowPlacementPoints", "")
        subEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subEnum.Property.Value.Look = New PropertyCheckboxLook()
        subEnum.Property.Tag = PropertyTagEnumeration.Refresh
        subEnum.Property.Comment = "Sets whether the hidden placement points and answer lines are shown on the number line so that only the point values must be identified."

        'Displayed values
        subEnum = propGrid.AppendProperty(propEnum, PropertyItemType.RadioButtonList, "Displayed Point Values", Me, "DisplayedValues", "")
        subEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The four displayed value choices make this row four lines tall.
        subEnum.Property.HeightMultiplier = subEnum.Property.Value.GetDisplayedValues.Length
        subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subEnum.Property.Comment = "Sets which point values are displayed on the number line."

        'Number of displayed points
        subEnum = propGrid.AppendSubCategory(propEnum, PropertyItemType.SubCategory, "Number of Displayed Points")
        ' Formatted in the current culture. The same text goes into both the low and the high
        ' comment, and the string is then reused for the starting point range.
        numericRange = (2).ToString("N0", Globalization.CultureInfo.CurrentCulture) _
                            & " to " & (11).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.List, "Points Low", Me, "NumberOfPointsLow", "")
        childEnum.Property.Comment = "Sets the low end of the number of points to be displayed on the number line. Valid values: " & numericRange
        childEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.List, "Points High", Me, "NumberOfPointsHigh", "")
        childEnum.Property.Comment = "Sets the high end of the number of points to be displayed on the number line. Valid values: " & numericRange
        childEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Starting Point
        subEnum = propGrid.AppendSubCategory(propEnum, PropertyItemType.SubCategory, "Starting Point")
        numericRange = (-99).ToString("N0", Globalization.CultureInfo.CurrentCulture) _
                            & " to " & (99).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.List, "Start Point Low", Me, "StartPointLow", "")
        childEnum.Property.Comment = "Sets the low end of the starting point of the points displayed on the number line. Valid values: " & numericRange
        childEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.List, "Start Point High", Me, "StartPointHigh", "")
        childEnum.Property.Comment = "Sets the high end of the starting point of the points displayed on the number line. Valid values: " & numericRange
        childEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Line Format
        subEnum = propGrid.AppendSubCategory(propEnum, PropertyItemType.SubCategory, "Line Format")

        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.List, "Line Color", Me, "LineColor", "")
        childEnum.Property.Tag = PropertyTagEnumeration.Refresh
        childEnum.Property.Comment = "The color used to display the number line. Press the ellipsis button to display the color selection dialog."

        ' The up-down feel steps through the range of 1 to 4 that the LineWidth validator
        ' enforces.
        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.Updown, "Line Width", Me, "LineWidth", "")
        childEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnum.Property.Tag = PropertyTagEnumeration.Refresh
        childEnum.Property.Comment = "Determines the width of the number line. Valid values: 1 to 4."


        ' Bound to the EditLineFont string with an edit button feel, so the row shows the font as
        ' text while the button opens the font editor.
        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.Font, "Line Labels Font", Me, "EditLineFont", "")
        childEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        childEnum.Property.Tag = PropertyTagEnumeration.Refresh
        childEnum.Property.Comment = "The font used to display the point labels on the line. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        childEnum = propGrid.AppendProperty(subEnum, PropertyItemType.List, "Line Labels Color", Me, "LineFontColor", "")
        childEnum.Property.Tag = PropertyTagEnumeration.Refresh
        childEnum.Property.Comment = "The color used to display the point labels on the line. Press the ellipsis button to display the color selection dialog."

        'Get the properties that are needed for all exercise sets
        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Starts from the application's saved number line font and colors, so a new set matches the
    ''' document's current style. Four exercises are created, one per row.
    ''' </summary>
    Public Sub New()
        ElementName = "NumberLines.NumberLinesFractions"
        Name = "Number Lines - Fractions"
        Instructions.Text = "Identify where each set of points should be placed on the number lines below."
        HasAnswerBank = True
        HasExercisesPerRow = False
        ' The later assignment wins, so HasAnswerBank ends as False.
        HasAnswerBank = False
        ExercisesPerRow = "1"
        NumberOfExercises = 4
        ' Assigning through the LineFont property also fills EditLineFont.
        LineFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
        LineColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines
        LineFontColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels
    End Sub

    ''' <summary>
    ''' The order matters: the data is drawn first, exercises are then created from it, and their
    ''' structure is built before the base class works with the items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After a file is opened, the value sets hold only what ReadElement restored. Their points
    ''' must be recreated before the exercises wrap them and build their lines.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreatePointsAfterOpen()
        CreateExercises()
        CreateStructure()
        ' RefreshStructure applies the fonts, colors and answer line options, which building the
        ' structure alone does not set.
        RefreshStructure()          'Make sure anything custom to this mode is refreshed after it is built
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then the number line formats are reapplied.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Draws new values for every exercise, replacing any existing ones. Each draw picks a
    ''' denominator from a random pool, a count of displayed points, a start point and a count of
    ''' placement points. Each range includes both of its ends, so low 3 and high 5 can give 3, 4 or
    ''' 5.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As NumberLinesFractionsValueSet
        Dim randomIntegerArray() As Integer
        Dim tryCount As Integer


        Dim minstartPoint As Integer = StartPointLow
        Dim maxstartPoint As Integer = StartPointHigh
        ' The low ends are passed through CheckMinValue together with the high ends before either
        ' is used as a bound for MyRandom.Next.
        minstartPoint = MyMath.Utilities.CheckMinValue(minstartPoint, maxstartPoint)

        Dim minNumberPoints As Integer = NumberOfPointsLow
        Dim maxNumberPoints As Integer = NumberOfPointsHigh
        minNumberPoints = MyMath.Utilities.CheckMinValue(minNumberPoints, maxNumberPoints)

        ' Pool of 200 entries built from the Denominators text; each exercise picks one entry with
        ' GetRandomCounter200.
        randomIntegerArray = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

        'Clear the collections of exercise information and the list of item objects
        ValueSets.Clear()
        ' Reset so that only duplicates from this run are counted.
        DuplicateCount = 0

        'Get a set of values for each item
        For i As Integer = 0 To NumberOfExercises - 1
            ' The same object is reused across retries. Each retry overwrites its fields and calls
            ' CreatePoints again, so only the last attempt is kept.
            valueSet = New NumberLinesFractionsValueSet
            tryCount = 0

repeatvalues:
            valueSet.Denominator = randomIntegerArray(MyMath.Utilities.GetRandomCounter200())
            valueSet.NumberOfDisplayedPoints = MyRandom.Next(minNumberPoints, maxNumberPoints + 1)
            valueSet.StartPoint = MyRandom.Next(minstartPoint, maxstartPoint + 1)
            valueSet.NumberOfPlacementPoints = GetNumberOfPlacementPoints(NumberOfPlacementPoints)
            valueSet.DisplayedPointValues = DisplayedValues
            valueSet.CreatePoints()

            ' tryCount runs from 0 to 10, which gives up to 11 attempts. If the 11th attempt is
            ' still a duplicate, DuplicateCount is incremented, tryCount becomes 11, and the
            ' duplicate is added anyway.
            If IsDuplicate(valueSet) = True Then
                If tryCount = 10 Then DuplicateCount = DuplicateCount + 1
                tryCount = tryCount + 1
                If tryCount <= 10 Then GoTo repeatvalues
            End If
            ValueSets.Add(valueSet)
        Next

        ' This only ever sets ShowDuplicates to True; a run without duplicates leaves any earlier
        ' value as it was.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Checks the new value set against the ones already accepted in this run, on four fields.
    ''' DisplayedPointValues is not compared, so it cannot make two sets count as different.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As NumberLinesFractionsValueSet) As Boolean
        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets(i).NumberOfDisplayedPoints = valueSet.NumberOfDisplayedPoints _
            AndAlso ValueSets(i).StartPoint = valueSet.StartPoint _
            AndAlso ValueSets(i).Denominator = valueSet.Denominator _
            AndAlso ValueSets(i).PlacementPointIndexes = valueSet.PlacementPointIndexes Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Any value not listed falls back to 5 points.
    ''' </summary>
    Private Function GetNumberOfPlacementPoints(ByVal numberOfPointsEnum As NumberOfPlacementPointsEnumeration) As Integer
        Dim intNumberOfPoints As Integer
        Select Case numberOfPointsEnum
            Case NumberOfPlacementPointsEnumeration.Two
                intNumberOfPoints = 2
            Case NumberOfPlacementPointsEnumeration.Four
                intNumberOfPoints = 4
            Case NumberOfPlacementPointsEnumeration.Five
                intNumberOfPoints = 5
            Case NumberOfPlacementPointsEnumeration.Six
                intNumberOfPoints = 6
            Case NumberOfPlacementPointsEnumeration.Eight
                intNumberOfPoints = 8
            Case NumberOfPlacementPointsEnumeration.Ten
                intNumberOfPoints = 10
            Case Else
                intNumberOfPoints = 5
        End Select

        Return intNumberOfPoints

    End Function

    ''' <summary>
    ''' Has each restored value set rebuild its points from the data that was read.
    ''' </summary>
    Private Sub CreatePointsAfterOpen()
        For i As Integer = 0 To ValueSets.Count - 1
            ValueSets(i).CreatePointsAfterOpen()
        Next
    End Sub

    ''' <summary>
    ''' Discards the current items and creates one exercise per value set. ExerciseIndex is the
    ''' value set's position, which EditItem passes to the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        Dim exercise As NumberLinesFractionsExercise

        For i As Integer = 0 To ValueSets.Count - 1
            exercise = New NumberLinesFractionsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Must run after CreateExercises, because each exercise builds its line from the value set it
    ''' was given.
    ''' </summary>
    Public Sub CreateStructure()
        'Have each exercise create the text layout for each part of its build up
        'Exercise objects can be text fields, text areas, boxes, and sub-exercise objects
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub


    ''' <summary>
    ''' RefreshStructure uses the current Appearance, Numbering and line settings.
    ''' CalculateDimensions runs last because the width and height come from the number line after
    ''' its fonts have been applied.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As NumberLinesFractionsExercise
        Dim exerciseFont As Font = Appearance.MyFont

        'Called on a menu update. A new font or color may have been selected
        'Have the item or group of items refreshed
        For Each exercise In Items
            'Set the answer line options
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            'Refresh the font, colors, and point strings
            exercise.RefreshStructureFormat(exerciseFont, Appearance.MyColor, Appearance.MyKeyColor, _
                                  ShowPlacementPoints, LineColor, LineWidth, LineFont, LineFontColor)
            'Draw the exercise number
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Each exercise lays its number line out to the full column width, less the numbering area.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        For Each exercise As NumberLinesFractionsExercise In Items
            exercise.Setup(columnWidth)
        Next
    End Sub

    ''' <summary>
    ''' The base change is applied first; only a NumberLineLabels change also replaces this set's
    ''' label font.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As System.Drawing.Font)
        MyBase.ApplyFontChange(applyChangeTo, newFont)
        If applyChangeTo = Enumerations.FontChangeEnumeration.NumberLineLabels Then
            LineFont = FontUtilities.GetFontClone(newFont)
        End If
    End Sub

    ''' <summary>
    ''' The base change is applied first; the two number line kinds are then mapped to the line
    ''' color and the label color.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As System.Drawing.Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = Enumerations.ColorChangeEnumeration.NumberLines Then
            LineColor = newColor
        ElseIf applyChangeTo = Enumerations.ColorChangeEnumeration.NumberLineLabels Then
            LineFontColor = newColor
        End If
    End Sub

    ''' <summary>
    ''' Puts the value sets in a random order and rebuilds the exercises from them, so each
    ''' exercise's index follows the new order. Formatting and dimensions are not refreshed here.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSets As New MyCollections.TCollection(Of NumberLinesFractionsValueSet)
        Dim tempItems As New ItemCollection
        Dim randomPosition As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        'Add the contents of the current collection and the current list of item data objects to tempory collections
        For i As Integer = 0 To ValueSets.Count - 1
            ' randomPosition(i) picks which current value set ends up in position i.
            tempValueSets.Add(CType(ValueSets(randomPosition(i)).Clone(), NumberLinesFractionsValueSet))
            tempItems.Add(CType(Me.Items(randomPosition(i)).Clone(), Exercise))
        Next

        'Clear the collections of exercise information and the list of item objects
        ValueSets.Clear()
        Me.Items.Clear()

        'Add the contents of the temporary collections to the current collection and the current list of item data objects
        For Each _answerModeValue As NumberLinesFractionsValueSet In tempValueSets
            ValueSets.Add(CType(_answerModeValue.Clone, NumberLinesFractionsValueSet))
        Next

        ' The exercises come from the reordered value sets; the cloned items in tempItems are not
        ' put back.
        Me.CreateExercises()
        Me.CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the set's own element, then its General properties, then the base content, and
    ''' finally a ValueSets element holding each value set's XML. The exercises themselves are not
    ''' written.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write the Instructions information
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.example")
        For Each valueSet As NumberLinesFractionsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings: the General properties plus the base options, without any value
    ''' sets.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads the General properties and base content. It then takes the first ValueSets descendant
    ''' and turns each of its child elements into a value set read from that element's children. The
    ''' value sets are appended to ValueSets; their points are rebuilt later by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        'Get the value sets
        Dim nodes As XPathNodeIterator
        Dim valueSet As NumberLinesFractionsValueSet
        nodes = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.example", True)
        nodes.MoveNext()
        nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
        If nodes.Count > 0 Then
            Do While nodes.MoveNext 'Move to the next value set node
                'The newValueSet that is passed to the Read method is populated with data and added to the collection
                valueSet = New NumberLinesFractionsValueSet
                Dim valueSetIterator As XPathNodeIterator = nodes.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(valueSetIterator)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the exercise's Edit reports a change, in which case its answer bank
    ''' entry is replaced. A Nothing item leaves the function with its default result of False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Exit Function

        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As NumberLinesFractionsExercise = TryCast(item, NumberLinesFractionsExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() = True Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Opens the font dialog on the number line label font. The color option is hidden because the
    ''' label color is set through LineFontColor.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        MyBase.EditElement1()
        Using _formFontDialog As New FormFontDialog
            _formFontDialog.HideColorOption = True
            _formFontDialog.MyFont = LineFont

            If _formFontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Assigning through the property also updates EditLineFont.
                LineFont = _formFontDialog.MyFont
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the reference to the value set collection, so it is replaced with a
    ''' clone of the collection. The base ExerciseSet overload of Clone then finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newNumberLines As NumberLinesFractions = CType(MemberwiseClone(), NumberLinesFractions)

        newNumberLines._ValueSets = CType(ValueSets.Clone(), MyCollections.TCollection(Of NumberLinesFractionsValueSet))
        newNumberLines = CType(Clone(CType(newNumberLines, DocData.ExerciseSet)), NumberLinesFractions)
        Return newNumberLines
    End Function
#End Region

End Class


''' <summary>
''' One number line exercise: it keeps the value set it displays and the number line it builds from
''' that value set, and passes layout, format and drawing calls on to the line.
''' </summary>
Public Class NumberLinesFractionsExercise
    Inherits Items.Exercise

#Region " Private Variables "
    Private m_numberLine As NumberLinesFractionsNumberLine
    Private m_valueSet As NumberLinesFractionsValueSet

#End Region

#Region " Public Methods "

    Public Sub New()
        m_numberLine = New NumberLinesFractionsNumberLine
        m_valueSet = New NumberLinesFractionsValueSet
    End Sub

    ''' <summary>
    ''' The value set passed in is stored itself, so the exercise and the set's ValueSets collection
    ''' refer to the same object.
    ''' </summary>
    Public Sub New(ByVal valueSet As NumberLinesFractionsValueSet)
        m_numberLine = New NumberLinesFractionsNumberLine
        m_valueSet = New NumberLinesFractionsValueSet
        m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' The line is built from the value set's points, its placement point indexes and its
    ''' denominator.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_numberLine.Build(m_valueSet.Points, m_valueSet.PlacementPointIndexes, m_valueSet.Denominator)
    End Sub

    Public Sub RefreshStructureFormat(ByVal myFont As System.Drawing.Font, ByVal myColor As System.Drawing.Color, _
                                      ByVal keyColor As System.Drawing.Color, ByVal showPlacementPoints As Boolean, _
                                      ByVal lineColor As Color, ByVal lineWidth As Integer, _
                                      ByVal lineFont As Font, ByVal lineFontColor As Color)
        m_numberLine.Refresh(myFont, myColor, keyColor, showPlacementPoints, lineColor, lineWidth, lineFont, lineFontColor)
    End Sub

    Public Sub Setup(ByVal columnWidth As Integer)
        m_numberLine.Setup(columnWidth - ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        InnerWidth = m_numberLine.Width
        ' The outer width adds back the numbering area that Setup removed.
        OuterWidth = m_numberLine.Width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        InnerHeight = m_numberLine.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The line starts to the right of the exercise number.
        Dim numberLineLeft As Integer = left + ExerciseNumberingAreaWidth
        m_numberLine.SetLocationLeft(numberLineLeft)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_numberLine.SetLocationTop(top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_numberLine.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_numberLine.SetAnswerLineOptions(answerLineOptions)
    End Sub

    ''' <summary>
    ''' Shows the no-editor message and reports that nothing changed, so EditItem does not touch the
    ''' answer bank.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_numberLine.AdjustLocationLeft(leftAdjustment)
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_numberLine.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' The value set, the number line and the exercise number label are cloned as well, so the copy
    ''' can be moved and restyled apart from the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As NumberLinesFractionsExercise = CType(MemberwiseClone(), NumberLinesFractionsExercise)
        newExercise.m_valueSet = CType(m_valueSet.Clone(), NumberLinesFractionsValueSet)
        newExercise.m_numberLine = CType(m_numberLine.Clone(), NumberLinesFractionsNumberLine)
        newExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
        Return newExercise
    End Function

    ''' <summary>
    ''' The exercise number is drawn first, then the line and its points, both with the same offsets
    ''' and zoom.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'Exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        'Draw the number line and points
        m_numberLine.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    ''' <summary>
    ''' Exercises are not serialized on their own; the set writes its value sets and rebuilds the
    ''' exercises from them.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
