' Defines an exercise set that generates integer number-line exercises and exposes their settings
' in a property grid. Generation reads the point-count bounds, start-point bounds, increments and
' distribution, then builds one value set per exercise, retrying when it finds a duplicate. Each
' value set is wrapped in an exercise, and the exercises' structures, formatting and dimensions
' are built in that order. The value sets are the shared state: exercises, shuffling, cloning and
' XML saving all work from them. After a document is opened the value sets come from XML, so their
' points are rebuilt before the exercises are recreated, and line formatting is reapplied on every
' refresh.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.Drawing

Namespace NumberLines
Public Class NumberLinesIntegers
    Inherits ExerciseSet

#Region "Value Sets and Properties"
    ''' <summary>
    ''' Holds one value set per exercise. GenerateNewData and ReadElement fill it, and
    ''' CreateExercises, Shuffle, WriteElement and Clone all read from it.
    ''' </summary>
    Private _valueSets As New TCollection(Of NumberLinesIntegersValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of NumberLinesIntegersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Lower bound on how many points each line displays. GenerateNewData draws a count between
    ''' this and NumberOfPointsHigh, and the grid validator keeps it within 2 to 11.
    ''' </summary>
    Private _numberOfPointsLow As Integer = 3
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 11)>
    Public Property NumberOfPointsLow() As Integer
        Get
            Return _numberOfPointsLow
        End Get
        Set(ByVal value As Integer)
            _numberOfPointsLow = value
        End Set
    End Property

    Private _numberOfPointsHigh As Integer = 3
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 11)>
    Public Property NumberOfPointsHigh() As Integer
        Get
            Return _numberOfPointsHigh
        End Get
        Set(ByVal value As Integer)
            _numberOfPointsHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for each line's starting value, paired with StartPointHigh. Its validator range
    ''' of -9999 to 9999 matches the range text shown in the grid.
    ''' </summary>
    Private _startPointLow As Integer = 0
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property StartPointLow() As Integer
        Set(ByVal Value As Integer)
            _startPointLow = Value
        End Set
        Get
            Return _startPointLow
        End Get
    End Property

    Private _startPointHigh As Integer = 0
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property StartPointHigh() As Integer
        Set(ByVal Value As Integer)
            _startPointHigh = Value
        End Set
        Get
            Return _startPointHigh
        End Get
    End Property

    ''' <summary>
    ''' Passed to GetRandomLong along with the digit ranges when each starting point is chosen. The
    ''' grid labels its two choices Normal and Balanced.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text so the count-by editor and the generic converter can hold the entry.
    ''' GenerateNewData turns it into an integer array and reads one element per exercise index.
    ''' </summary>
    Private _increments As String = "50"
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorCountBy), GetType(Drawing.Design.UITypeEditor))>
    Public Property Increments() As String
        Get
            Return _increments
        End Get
        Set(ByVal Value As String)
            _increments = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied unchanged onto each value set as DisplayedPointValues during generation.
    ''' </summary>
    Private _displayedValues As DisplayedValuesEnumeration = DisplayedValuesEnumeration.FirstLast
    <Browsable(True)>
    <PropertyValueDisplayedAs("First and Last", "Random 2", "Random 3", "Random 4")>
    Public Property DisplayedValues() As DisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set(ByVal value As DisplayedValuesEnumeration)
            _displayedValues = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as an enumeration and turned into a point count by GetNumberOfPlacementPoints during
    ''' generation.
    ''' </summary>
    Private _numberOfPlacementPoints As NumberOfPlacementPointsEnumeration = NumberOfPlacementPointsEnumeration.Four
    <Browsable(True)>
    <PropertyValueDisplayedAs("Two", "Four", "Five", "Six", "Eight", "Ten")>
    Public Property NumberOfPlacementPoints() As NumberOfPlacementPointsEnumeration
        Get
            Return _numberOfPlacementPoints
        End Get
        Set(ByVal value As NumberOfPlacementPointsEnumeration)
            _numberOfPlacementPoints = value
        End Set
    End Property


    ''' <summary>
    ''' Affects only formatting, so RefreshStructure passes it to each exercise instead of storing
    ''' it in the value sets.
    ''' </summary>
    Private _showPlacementPoints As Boolean
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property ShowPlacementPoints() As Boolean
        Get
            Return _showPlacementPoints
        End Get
        Set(ByVal Value As Boolean)
            _showPlacementPoints = Value
        End Set
    End Property

    ''' <summary>
    ''' Line color for every exercise in the set, sent to the exercises by RefreshStructure and
    ''' replaced by ApplyColorChange for the NumberLines target.
    ''' </summary>
    Private _lineColor As System.Drawing.Color = System.Drawing.Color.Black
    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property LineColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            _lineColor = Value
        End Set
        Get
            Return _lineColor
        End Get
    End Property

    ''' <summary>
    ''' Width of the drawn line, validated to 1 through 4.
    ''' </summary>
    Private _lineWidth As Integer = 1
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
    Public Property LineWidth() As Integer
        Set(ByVal Value As Integer)
            _lineWidth = Value
        End Set
        Get
            Return _lineWidth
        End Get
    End Property

    ''' <summary>
    ''' Text form of LineFont, shown in the grid's font row. The LineFont setter rewrites it, so
    ''' assigning LineFont keeps the two values in step.
    ''' </summary>
    Private _editLineFont As String = String.Empty
    Public Property EditLineFont() As String
        Set(ByVal Value As String)
            _editLineFont = Value
        End Set
        Get
            Return _editLineFont
        End Get
    End Property
    Private _lineFont As Drawing.Font
    <Browsable(True)>
    Public Property LineFont() As Drawing.Font
        Get
            Return _lineFont
        End Get
        Set(ByVal value As Drawing.Font)
            _lineFont = value
            ' Joins name, size and style with commas, so a 12 point bold font becomes "<name>, 12,
            ' Bold". A null font clears the text instead.
            If _lineFont IsNot Nothing Then
                EditLineFont = _lineFont.Name & ", " & _lineFont.Size & ", " & _lineFont.Style.ToString
            Else
                EditLineFont = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Label color, replaced by ApplyColorChange for the NumberLineLabels target.
    ''' </summary>
    Private _lineFontColor As System.Drawing.Color = Color.DimGray
    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property LineFontColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            _lineFontColor = Value
        End Set
        Get
            Return _lineFontColor
        End Get
    End Property

#End Region

#Region "Initialization and Overrides"

    ''' <summary>
    ''' Appends this set's rows to the grid after the shared initial rows and before the final ones.
    ''' Rows that change the generated numbers carry the ExerciseSetGenerate tag, while the line
    ''' color, width, label font, label color and show-placement rows carry Refresh. Throws when the
    ''' grid is null.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim categoryEnum As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing
        Dim rangeText As String = String.Empty

        'Get the initial properties
        categoryEnum = GetInitialProperties(propGrid)

        'General
        pEnum = propGrid.AppendProperty(categoryEnum, PropertyItemType.RadioButtonList, "Number of Placement Points", Me, "NumberOfPlacementPoints", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizes the row by the number of displayed choices, so each of the six placement options
        ' gets a line of the radio list.
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum.Property.Comment = "Sets the number of points and corresponding point values that are to be placed on the number line."

        pEnum = propGrid.AppendProperty(categoryEnum, PropertyItemType.CheckBox, "Show Hidden Placement Points", Me, "ShowPlacementPoints", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum.Property.Value.Look = New PropertyCheckboxLook
        pEnum.Property.Tag = PropertyTagEnumeration.Refresh
        pEnum.Property.Comment = "Sets whether the hidden placement points and answer lines are shown on the number line so that only the point values must be identified."

        pEnum = propGrid.AppendProperty(categoryEnum, PropertyItemType.RadioButtonList, "Displayed Point Values", Me, "DisplayedValues", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum.Property.Comment = "Sets which point values are displayed on the number line."

        pEnum = propGrid.AppendProperty(categoryEnum, PropertyItemType.List, "Increments", Me, "Increments", "")
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum.Property.Comment = "Sets the point increment between displayed points on the number line. Points falling within the increment will be hidden (not displayed)."

        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyItemType.SubCategory, "Number of Displayed Points")

        ' Formats the limits with digit grouping in the current culture. The same text is appended
        ' to both the Points Low and Points High rows.
        rangeText = (2).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (11).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.List, "Points Low", Me, "NumberOfPointsLow", "")
        pEnum.Property.Comment = "Sets the low end of the number of points to be displayed on the number line. Valid values: " & rangeText
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.List, "Points High", Me, "NumberOfPointsHigh", "")
        pEnum.Property.Comment = "Sets the high end of the number of points to be displayed on the number line. Valid values: " & rangeText
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyItemType.SubCategory, "Starting Point")

        ' With comma grouping this gives "-9,999 to 9,999", matching the StartPoint validators.
        rangeText = (-9999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.List, "Start Point Low", Me, "StartPointLow", "")
        pEnum.Property.Comment = "Sets the low end of the starting point of the points displayed on the number line. Valid values: " & rangeText
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.List, "Start Point High", Me, "StartPointHigh", "")
        pEnum.Property.Comment = "Sets the high end of the starting point of the points displayed on the number line. Valid values: " & rangeText
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Appended under the Starting Point subcategory because it shapes how starting values
        ' spread across that range.
        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.RadioButtonList, "Distribution", Me, "Distribution", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyItemType.SubCategory, "Line Format")

        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.List, "Line Color", Me, "LineColor", "")
        pEnum.Property.Tag = PropertyTagEnumeration.Refresh
        pEnum.Property.Comment = "The color used to display the number line. Press the ellipsis button to display the color selection dialog."

        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.Updown, "Line Width", Me, "LineWidth", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum.Property.Tag = PropertyTagEnumeration.Refresh
        pEnum.Property.Comment = "Determines the width of the number line. Valid values: 1 to 4."

        ' The font row is bound to the string EditLineFont, not to LineFont itself.
        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.Font, "Line Labels Font", Me, "EditLineFont", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pEnum.Property.Tag = PropertyTagEnumeration.Refresh
        pEnum.Property.Comment = "The font used to display the point labels on the line. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        pEnum = propGrid.AppendProperty(subCategoryEnum, PropertyItemType.List, "Line Labels Color", Me, "LineFontColor", "")
        pEnum.Property.Tag = PropertyTagEnumeration.Refresh
        pEnum.Property.Comment = "The color used to display the point labels on the line. Press the ellipsis button to display the color selection dialog."

        'Get the final properties
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Sets the identity, instructions, layout flags and a default of four exercises. It then takes
    ''' the line font, line color and label color from the application-wide document settings.
    ''' </summary>
    Public Sub New()
        ElementName = "NumberLines.NumberLinesIntegers"
        Name = "Number Lines - Integers"
        Instructions.Text = "Identify where each set of points should be placed on the number lines below."

        HasAnswerBank = True
        HasExercisesPerRow = False
        HasAnswerBank = False
        ExercisesPerRow = "1"
        NumberOfExercises = 4

        LineFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
        LineColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines
        LineFontColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels
    End Sub

#End Region

#Region "Set Methods"

    ''' <summary>
    ''' Regenerates the values first, because CreateExercises builds exercises from the fresh value
    ''' sets and CreateStructure builds each line from their points. The base call runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets read from XML need their points rebuilt before the exercises and structures can
    ''' use them. RefreshStructure then applies formatting before the base setup receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreatePointsAfterOpen()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Reapplies this set's line formatting after the base refresh, without regenerating any
    ''' values.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region "Generate Data and Exercises"

    ''' <summary>
    ''' Builds a fresh collection of value sets. Each exercise gets a random displayed-point count
    ''' within the low-to-high range, the increment at its own index, a start point from
    ''' GetRandomLong, the placement point count and the display mode, and CreatePoints then derives
    ''' its points. Up to eleven attempts are made to avoid a duplicate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As NumberLinesIntegersValueSet
        ' Increments are indexed by exercise number below, so exercise index i uses element i of
        ' this array.
        Dim incrementValues() As Integer = MyMath.Utilities.GetRandomIntegerArray(Increments, 200)
        Dim startPointLo As Integer = StartPointLow
        Dim startPointHi As Integer = StartPointHigh
        Dim numberOfPointsLo As Integer
        Dim numberOfPointsHi As Integer
        Dim loopCount As Integer

        ' Each low bound goes through CheckMinValue with its high bound before any random draw
        ' uses it.
        startPointLo = MyMath.Utilities.CheckMinValue(startPointLo, startPointHi)
        numberOfPointsLo = NumberOfPointsLow
        numberOfPointsHi = NumberOfPointsHigh
        numberOfPointsLo = MyMath.Utilities.CheckMinValue(numberOfPointsLo, numberOfPointsHi)
        ' Digit ranges are built once from the start bounds and reused for every start point drawn
        ' below.
        Dim ranges As TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(startPointLo, startPointHi)

        ' Clearing first means IsDuplicate compares only against value sets made in this run.
        _valueSets.Clear()
        DuplicateCount = 0

        For index As Integer = 0 To NumberOfExercises - 1
            valueSet = New NumberLinesIntegersValueSet
            ' Attempts run for loopCount 0 through 10. The point count drawn next adds one to the
            ' high bound because Next excludes its upper limit, so a low of 3 and a high of 5
            ' yield 3, 4 or 5.
            loopCount = 0
            'Get exercise values and make sure it is not a duplicate
            Do
                'Get question values
                valueSet.NumberOfDisplayedPoints = MyRandom.Next(numberOfPointsLo, numberOfPointsHi + 1)
                valueSet.DisplayedPointIncrement = incrementValues(index)
                valueSet.StartPoint = MyMath.Utilities.GetRandomLong(startPointLo, startPointHi, Distribution, ranges)
                valueSet.NumberOfPlacementPoints = GetNumberOfPlacementPoints(NumberOfPlacementPoints)
                valueSet.DisplayedPointValues = DisplayedValues
                ' Points are derived only after every input above has been set.
                valueSet.CreatePoints()

                'Make sure this is not a duplicate
                If Not IsDuplicate(valueSet) Then
                    Exit Do
                Else
                    ' On the last attempt (loopCount 10) a duplicate is counted and the loop then
                    ' ends, so that value set is still added.
                    If loopCount = 10 Then
                        DuplicateCount += 1
                    End If
                End If
                loopCount += 1
            Loop While loopCount <= 10

            _valueSets.Add(valueSet)
        Next

        ' Any duplicate that survived all attempts sets ShowDuplicates.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Two value sets match when the displayed point count, start point, increment and
    ''' PlacementPoints are all equal. The display mode is not compared.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As NumberLinesIntegersValueSet) As Boolean
        For index As Integer = 0 To _valueSets.Count - 1
            If _valueSets.Item(index).NumberOfDisplayedPoints = valueSet.NumberOfDisplayedPoints AndAlso _
                _valueSets.Item(index).StartPoint = valueSet.StartPoint AndAlso _
                _valueSets.Item(index).DisplayedPointIncrement = valueSet.DisplayedPointIncrement AndAlso _
                _valueSets.Item(index).PlacementPoints = valueSet.PlacementPoints Then
                'This point is a duplicate
                Return True
            End If
        Next
        'This point is not a duplicate
        Return False
    End Function

    ''' <summary>
    ''' Maps the enumeration to its count, so Eight gives 8. Any other value falls back to 5.
    ''' </summary>
    Private Function GetNumberOfPlacementPoints(ByVal numberOfPointsEnum As NumberOfPlacementPointsEnumeration) As Integer
        Dim numberOfPoints As Integer

        Select Case numberOfPointsEnum
            Case NumberOfPlacementPointsEnumeration.Two
                numberOfPoints = 2
            Case NumberOfPlacementPointsEnumeration.Four
                numberOfPoints = 4
            Case NumberOfPlacementPointsEnumeration.Five
                numberOfPoints = 5
            Case NumberOfPlacementPointsEnumeration.Six
                numberOfPoints = 6
            Case NumberOfPlacementPointsEnumeration.Eight
                numberOfPoints = 8
            Case NumberOfPlacementPointsEnumeration.Ten
                numberOfPoints = 10
            Case Else
                numberOfPoints = 5
        End Select

        Return numberOfPoints
    End Function

    ''' <summary>
    ''' Used after opening, when the value sets were filled by ReadXml.
    ''' </summary>
    Private Sub CreatePointsAfterOpen()
        For index As Integer = 0 To _valueSets.Count - 1
            _valueSets.Item(index).CreatePointsAfterOpen()
        Next
    End Sub

    ''' <summary>
    ''' Replaces every item with a new exercise per value set, in collection order. ExerciseIndex is
    ''' set to that position so EditItem can address the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As NumberLinesIntegersExercise
        For index As Integer = 0 To _valueSets.Count - 1
            exercise = New NumberLinesIntegersExercise(_valueSets.Item(index))
            exercise.ExerciseIndex = index
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Builds each exercise's number line from its value set's points, so it has to follow
    ''' CreateExercises.
    ''' </summary>
    Public Sub CreateStructure()
        Dim exercise As Exercise

        For Each exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Pushes the current answer line options, appearance font and colors, line settings and
    ''' numbering style into every exercise. Dimensions are computed last, from the number line's
    ''' resulting width and height.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As NumberLinesIntegersExercise
        Dim currentFont As Font = Appearance.MyFont

        For Each exercise In Me.Items
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            exercise.RefreshStructureFormat(currentFont, Appearance.MyColor, Appearance.MyKeyColor, ShowPlacementPoints, _
                                                LineColor, LineWidth, LineFont, LineFontColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Each exercise sizes its line to the column width minus its numbering area.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim exercise As NumberLinesIntegersExercise

        For Each exercise In Me.Items
            'Try adjusting the width for this
            exercise.Setup(columnWidth)
        Next
    End Sub

#End Region

#Region "Change Font and Color"

    ''' <summary>
    ''' The base class handles the other targets. For number line labels, LineFont is replaced,
    ''' which also refreshes EditLineFont.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
        MyBase.ApplyFontChange(applyChangeTo, newFont)
        'apply changes that are not already handled by base class method
        If applyChangeTo = FontChangeEnumeration.NumberLineLabels Then
            LineFont = FontUtilities.GetFontClone(newFont)
        End If
    End Sub

    ''' <summary>
    ''' The two checks are independent, so each target updates only its own color.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        'apply changes that are not already handled by base class method
        If applyChangeTo = ColorChangeEnumeration.NumberLines Then
            LineColor = newColor
        End If
        If applyChangeTo = ColorChangeEnumeration.NumberLineLabels Then
            LineFontColor = newColor
        End If
    End Sub

#End Region

#Region "Shuffle"

    ''' <summary>
    ''' Reorders the value sets by the scrambled index list, then rebuilds exercises and structures
    ''' from the reordered sets. This renumbers ExerciseIndex to follow the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of NumberLinesIntegersValueSet)
        Dim newItems As New ItemCollection
        Dim scrambledIndexes As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(_valueSets.Count)
        For index As Integer = 0 To _valueSets.Count - 1
            newValueSets.Add(CType(_valueSets.Item(scrambledIndexes.Item(index)).Clone, NumberLinesIntegersValueSet))
            newItems.Add(CType(Me.Items.Item(scrambledIndexes.Item(index)).Clone, Exercise))
        Next
        _valueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As NumberLinesIntegersValueSet In newValueSets
            _valueSets.Add(CType(valueSet.Clone, NumberLinesIntegersValueSet))
        Next
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub

#End Region

#Region "Save and Open"

    ''' <summary>
    ''' Writes the general properties, then the base set's data, then a ValueSets element holding
    ''' each value set, and ReadElement reads the same three parts. Throws when the writer is null.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        Dim valueSet As NumberLinesIntegersValueSet

        'Write the main element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        'Write the properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Write the exercise set properties
        writer = MyBase.WriteElement(writer)
        'Write the value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet In _valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'Close the main element
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings, not the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the parts WriteElement writes. Value sets are appended to the existing collection, and
    ''' their points are not built here because SetupAfterOpen does that. A null iterator is
    ''' ignored.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'First read the properties
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Read the exercise set properties
        MyBase.ReadElement(iterator)
        'Next read the value sets
        Dim iterNode As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        Dim subNode As XPathNodeIterator
        Dim newValueSet As NumberLinesIntegersValueSet
        ' Moves onto the first ValueSets element found. Each of its element children is one saved
        ' value set.
        iterNode.MoveNext()
        iterNode = iterNode.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If iterNode.Count > 0 Then
            Do While iterNode.MoveNext
                newValueSet = New NumberLinesIntegersValueSet
                subNode = iterNode.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                ' Each value set reads from its own child elements.
                newValueSet.ReadXml(subNode)
                _valueSets.Add(newValueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "Edit Item and Elements"

    ''' <summary>
    ''' Edits only exercise items of this set's exercise type. When the edit reports a change, the
    ''' answer bank entry at that exercise's index is replaced.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As NumberLinesIntegersExercise = TryCast(item, NumberLinesIntegersExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens a font dialog for the line labels with the color option hidden, since label color has
    ''' its own row. OK assigns LineFont and returns True, and cancel returns False.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        MyBase.EditElement1()

        Using myDialog As New FormFontDialog
            myDialog.HideColorOption = True
            myDialog.MyFont = LineFont
            If myDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                LineFont = myDialog.MyFont
                Return True
            End If
        End Using
        Return False
    End Function

#End Region

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing _valueSets, so the collection is replaced with
    ''' its own Clone before the base class clones the inherited members.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'Clone simple members
        Dim newNumberLinesIntegers As NumberLinesIntegers = CType(Me.MemberwiseClone, NumberLinesIntegers)
        'Clone reference members
        newNumberLinesIntegers._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of NumberLinesIntegersValueSet))
        'Do Base Clone
        newNumberLinesIntegers = CType(MyBase.Clone(newNumberLinesIntegers), NumberLinesIntegers)
        Return newNumberLinesIntegers
    End Function

End Class
End Namespace
