' Builds a worksheet section of decimal number-line exercises from user-set ranges.
' GenerateNewData fills ValueSets with random value sets and retries to avoid duplicates.
' CreateExercises wraps each value set in an exercise item, and CreateStructure and
' RefreshStructure then build and format those items. When a document is reopened, points are
' rebuilt from the stored value sets instead of being drawn again. Items and ValueSets stay
' parallel: the exercise at index i comes from value set i, so any change to ValueSets must be
' followed by CreateExercises and CreateStructure.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace NumberLines

Public Class NumberLinesDecimals
    Inherits ExerciseSet

    ''' <summary>
    ''' Backing list of per-exercise value sets. Clone gives each copy its own cloned collection in
    ''' place of the reference that MemberwiseClone would share.
    ''' </summary>
    Private _valueSets As New TCollection(Of NumberLinesDecimalsValueSet)()

    ''' <summary>
    ''' Read-only, so callers can add or clear entries but cannot swap the collection; ReadElement
    ''' appends to it and GenerateNewData clears and refills it.
    ''' </summary>
    Public ReadOnly Property ValueSets As TCollection(Of NumberLinesDecimalsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Passed as text to Utilities.GetDecimalPlaces in GenerateNewData, which returns the array
    ''' that each value set's decimal place is picked from.
    ''' </summary>
    <Browsable(True),
     TypeConverter(GetType(ConverterGeneric)),
     Editor(GetType(EditorDecimalPlacesNoZero), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DecimalPlaces As String = 1

    ''' <summary>
    ''' Lower bound of the displayed-point count; GenerateNewData calls MyRandom.Next(low, high +
    ''' 1), so with low 3 and high 5 the call is Next(3, 6).
    ''' </summary>
    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), 2, 11)>
    Public Property NumberOfPointsLow As Integer = 3

    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), 2, 11)>
    Public Property NumberOfPointsHigh As Integer = 3

    ''' <summary>
    ''' Lower bound of the start point; it goes through CheckMinValue against StartPointHigh, and
    ''' both bounds feed SetRanges and GetRandomLong.
    ''' </summary>
    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property StartPointLow As Integer = 0

    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
    Public Property StartPointHigh As Integer = 0

    ''' <summary>
    ''' Passed with the precomputed ranges to GetRandomLong to choose how start points spread across
    ''' the range.
    ''' </summary>
    <Browsable(True),
     PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Normal

    ''' <summary>
    ''' Copied unchanged into each value set's DisplayedPointValues before its points are created.
    ''' </summary>
    <Browsable(True),
     PropertyValueDisplayedAs("First and Last", "Random 2", "Random 3", "Random 4")>
    Public Property DisplayedValues As DisplayedValuesEnumeration = DisplayedValuesEnumeration.FirstLast

    ''' <summary>
    ''' Converted to a plain count by GetNumberOfPlacementPoints for each value set.
    ''' </summary>
    <Browsable(True),
     PropertyValueDisplayedAs("Two", "Four", "Five", "Six", "Eight", "Ten")>
    Public Property NumberOfPlacementPoints As NumberOfPlacementPointsEnumeration =
        NumberOfPlacementPointsEnumeration.Four

    ''' <summary>
    ''' Tagged Refresh in the grid and applied in RefreshStructure, so toggling it reformats without
    ''' drawing new values.
    ''' </summary>
    <Browsable(True),
     PropertyValueDisplayedAs("", "")>
    Public Property ShowPlacementPoints As Boolean

    <Browsable(True),
     Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
     ForceEditor()>
    Public Property LineColor As Color = Color.Black

    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
    Public Property LineWidth As Integer = 1


    ''' <summary>
    ''' Text form of LineFont that the grid's font entry binds to; the LineFont setter keeps it in
    ''' step.
    ''' </summary>
    Public Property EditLineFont As String = String.Empty

    <Browsable(True)>
    Public Property LineFont As Font
        Get
            Return _lineFont
        End Get

        Set
            ' Writing the field before building the text keeps the getter and the text in
            ' agreement.
            _lineFont = Value
            If _lineFont IsNot Nothing Then
                ' Produces "name, size, style"; for example, a 12-point bold Arial font gives
                ' "Arial, 12, Bold".
                EditLineFont = _lineFont.Name & ", " & _lineFont.Size & ", " & _lineFont.Style.ToString()
            Else
                ' Cleared on Nothing so the grid does not show text for a font that is gone.
                EditLineFont = String.Empty
            End If
        End Set
    End Property

    <Browsable(True),
     Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
     ForceEditor()>
    Public Property LineFontColor As Color = Color.DimGray

    ''' <summary>
    ''' Sets defaults for a new set; the line font and colours come from the application's document
    ''' settings.
    ''' </summary>
    Public Sub New()
        ElementName = "NumberLines.NumberLinesDecimals"
        Name = "Number Lines - Decimals"
        Instructions.Text = "Identify where each set of points should be placed on the number lines below."
        HasAnswerBank = True
        HasExercisesPerRow = False
        HasAnswerBank = False
        ExercisesPerRow = "1"
        NumberOfExercises = 4

        ' A clone is stored so that the set does not hold the same font instance as the
        ' application settings.
        LineFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
        LineColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines
        LineFontColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels
    End Sub

    ''' <summary>
    ''' Adds this set's entries between GetInitialProperties and GetFinalProperties. Entries that
    ''' change generated values are tagged ExerciseSetGenerate, and appearance-only entries are
    ''' tagged Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim cat As PropertyEnumerator = Nothing
        Dim subCat As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        Dim validRangeText = String.Empty

        cat = GetInitialProperties(propGrid)

        subCat = propGrid.AppendProperty(cat, 8001, "Decimal Places", Me, "DecimalPlaces", "")
        subCat.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subCat.Property.Comment = "Sets the number of decimal places to show in the number line values."

        subCat = propGrid.AppendProperty(cat, PropertyItemType.RadioButtonList, "Number of Placement Points", Me, "NumberOfPlacementPoints", "")
        subCat.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subCat.Property.Value.Look = New PropertyRadioButtonLook()
        ' One row per displayed option, so the six placement choices take six rows of height.
        subCat.Property.HeightMultiplier = subCat.Property.Value.GetDisplayedValues().Length
        subCat.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subCat.Property.Comment =
            "Sets the number of points and corresponding point values that are to be placed on the number line."

        subCat = propGrid.AppendProperty(cat, PropertyItemType.CheckBox, "Show Hidden Placement Points", Me, "ShowPlacementPoints", "")
        subCat.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCat.Property.Value.Look = New PropertyCheckboxLook()
        subCat.Property.Tag = PropertyTagEnumeration.Refresh
        subCat.Property.Comment =
            "Sets whether the hidden placement points and answer lines are shown on the number line so " &
            "that only the point values must be identified."

        subCat = propGrid.AppendProperty(cat, PropertyItemType.RadioButtonList, "Displayed Point Values", Me, "DisplayedValues", "")
        subCat.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subCat.Property.Value.Look = New PropertyRadioButtonLook()
        subCat.Property.HeightMultiplier = subCat.Property.Value.GetDisplayedValues().Length
        subCat.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        subCat.Property.Comment = "Sets which point values are displayed on the number line."


        subCat = propGrid.AppendSubCategory(cat, PropertyItemType.SubCategory, "Number of Displayed Points")
        ' Formatted with the current culture's "N0" so the hint matches the validator bounds of 2
        ' to 11 on the two point-count properties.
        validRangeText = (2).ToString("N0", CultureInfo.CurrentCulture) & " to " &
                         (11).ToString("N0", CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.List, "Points Low", Me, "NumberOfPointsLow", "")
        propEnum.Property.Comment = "Sets the low end of the number of points to be displayed on the " &
                                    "number line. Valid values: " & validRangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.List, "Points High", Me, "NumberOfPointsHigh", "")
        propEnum.Property.Comment = "Sets the high end of the number of points to be displayed on the " &
                                    "number line. Valid values: " & validRangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


        subCat = propGrid.AppendSubCategory(cat, PropertyItemType.SubCategory, "Starting Point")
        ' Same approach for the start-point bounds; in a culture with comma grouping this reads
        ' "-9,999 to 9,999".
        validRangeText = (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to " &
                         (9999).ToString("N0", CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.List, "Start Point Low", Me, "StartPointLow", "")
        propEnum.Property.Comment =
            "Sets the low end of the starting point of the points displayed on the number line. " &
            "Valid values: " & validRangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.List, "Start Point High", Me, "StartPointHigh", "")
        propEnum.Property.Comment = "Sets the high end of the starting point of the points displayed on the " &
                                    "number line. Valid values: " & validRangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.RadioButtonList, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment =
            "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subCat = propGrid.AppendSubCategory(cat, PropertyItemType.SubCategory, "Line Format")
        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.List, "Line Color", Me, "LineColor", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment =
            "The color used to display the number line. Press the ellipsis button to display the color selection dialog."

        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.Updown, "Line Width", Me, "LineWidth", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines the width of the number line. Valid values: 1 to 4."

        ' Bound to the EditLineFont string rather than the Font object, with an edit button that
        ' opens the font dialog.
        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.Font, "Line Labels Font", Me, "EditLineFont", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment =
            "The font used to display the point labels on the line. Press the ellipsis button to display " &
            "the font selection dialog. Maximum font size is 144 points."

        propEnum = propGrid.AppendProperty(subCat, PropertyItemType.List, "Line Labels Color", Me, "LineFontColor", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment =
            "The color used to display the point labels on the line. Press the ellipsis button to display " &
            "the color selection dialog."

        GetFinalProperties(propGrid)
    End Sub

#Region " Public Structure Methods "
    ''' <summary>
    ''' Order matters: data first, then one exercise per value set, then their structure, and only
    ''' then the base step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Reopening rebuilds points from the loaded value sets instead of generating new ones, so
    ''' saved worksheets keep their numbers; formatting is applied before the base receives the
    ''' width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        CreatePointsAfterOpen()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises new value sets from the current settings and replaces any previous
    ''' ones.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim ValueSet As NumberLinesDecimalsValueSet,
            lowStart As Integer = StartPointLow,
            highStart As Integer = StartPointHigh,
            lowPoints As Integer = NumberOfPointsLow,
            highPoints As Integer = NumberOfPointsHigh,
            ranges As TCollection(Of DigitRange)

        ' Low bounds go through CheckMinValue against their high bounds before any random draw
        ' uses them.
        lowStart = Utilities.CheckMinValue(lowStart, highStart)
        lowPoints = Utilities.CheckMinValue(lowPoints, highPoints)
        ranges = Utilities.SetRanges(lowStart, highStart)
        ' The array of candidate decimal places is built once and indexed per attempt through
        ' GetDecimalCounter.
        Dim decArray = Utilities.GetDecimalPlaces(DecimalPlaces, 100)

        ' Clearing first means IsDuplicate compares only against sets accepted in this run.
        ValueSets.Clear()
        DuplicateCount = 0
        Dim count As Integer
        For i = 0 To NumberOfExercises - 1
            ValueSet = New NumberLinesDecimalsValueSet()

            ' Each exercise gets up to 11 attempts (count 0 through 10); if the attempt at count
            ' 10 is still a duplicate, DuplicateCount rises, count becomes 11, the loop ends, and
            ' that duplicate is kept.
            count = 0
            Do
                ' All fields are redrawn on each attempt, so a retry can differ in any of them.
                ValueSet.DecimalPlace = decArray(Utilities.GetDecimalCounter())
                ValueSet.NumberOfDisplayedPoints = MyRandom.Next(lowPoints, highPoints + 1)
                ValueSet.StartPoint =
                    Utilities.GetRandomLong(lowStart, highStart, Distribution, ranges)
                ValueSet.NumberOfPlacementPoints = GetNumberOfPlacementPoints(NumberOfPlacementPoints)
                ValueSet.DisplayedPointValues = DisplayedValues
                ' Points must be created before IsDuplicate runs because it compares
                ' OrderedPlacementPoints.
                ValueSet.CreatePoints()

                If Not IsDuplicate(ValueSet) Then
                    Exit Do
                End If

                If count = 10 Then
                    DuplicateCount += 1
                End If
                count += 1
            Loop While count <= 10

            ValueSets.Add(ValueSet)
        Next

        ' Only sets ShowDuplicates when a duplicate was kept; this method does not reset it to
        ' False.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' A candidate counts as a duplicate only when all four fields match one already-accepted set:
    ''' point count, start point, ordered placement points and decimal place.
    ''' </summary>
    Private Function IsDuplicate(valueSet As NumberLinesDecimalsValueSet) As Boolean
        For i = 0 To ValueSets.Count - 1
            If (ValueSets(i).NumberOfDisplayedPoints = valueSet.NumberOfDisplayedPoints) AndAlso
               (ValueSets(i).StartPoint = valueSet.StartPoint) AndAlso
               (ValueSets(i).OrderedPlacementPoints = valueSet.OrderedPlacementPoints) AndAlso
               (ValueSets(i).DecimalPlace = valueSet.DecimalPlace) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Maps the enum choice to its count; any value not listed falls back to 5.
    ''' </summary>
    Private Function GetNumberOfPlacementPoints(numberOfPointsEnum As NumberOfPlacementPointsEnumeration) As Integer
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
    ''' Asks each loaded value set to rebuild its points from its stored state.
    ''' </summary>
    Private Sub CreatePointsAfterOpen()

        For i = 0 To ValueSets.Count - 1
            ValueSets(i).CreatePointsAfterOpen()
        Next
    End Sub

#End Region

#Region " Public Exercise Methods "
    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set, in ValueSets order.
    ''' </summary>
    Public Sub CreateExercises()
        Dim index As Integer
        Dim numberLine As NumberLinesDecimalsExercise

        Items.Clear()
        For index = 0 To ValueSets.Count - 1
            numberLine = New NumberLinesDecimalsExercise(ValueSets(index))
            ' The index is what EditItem passes to the answer bank, so it must equal the value
            ' set's position.
            numberLine.ExerciseIndex = index
            Items.Add(numberLine)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each Numberline As Exercise In Items
            Numberline.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies the set's appearance, answer-line, line and numbering settings to every exercise,
    ''' then recalculates each one's size after the fonts and widths are in place.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim numberline As NumberLinesDecimalsExercise,
            currentFont As Font = Appearance.MyFont,
            placementPointsFont As Font = New Font(currentFont.FontFamily, CSng(currentFont.Size * 0.7),
                                                   currentFont.Style)

        For Each item In Items
            numberline = CType(item, NumberLinesDecimalsExercise)

            numberline.SetAnswerLineOptions(Appearance.AnswerLines)
            numberline.RefreshStructureFormat(currentFont, Appearance.MyColor, Appearance.MyKeyColor,
                                              ShowPlacementPoints, LineColor, LineWidth, LineFont,
                                              LineFontColor)
            numberline.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            numberline.CalculateDimensions()
        Next

        placementPointsFont.Dispose()
    End Sub

    ''' <summary>
    ''' Each exercise lays itself out for the given column width.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(columnWidth As Integer, numberOfItemColumns As Integer)

        For Each numberline As NumberLinesDecimalsExercise In Items
            numberline.Setup(columnWidth)
        Next
    End Sub

    ''' <summary>
    ''' The base change runs first; only the number-line label target replaces LineFont, and the
    ''' setter refreshes EditLineFont.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)

        MyBase.ApplyFontChange(applyChangeTo, newFont)
        If applyChangeTo = FontChangeEnumeration.NumberLineLabels Then
            LineFont = FontUtilities.GetFontClone(newFont)
        End If
    End Sub

    ''' <summary>
    ''' The two checks are independent; each target updates only its own colour.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)

        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = ColorChangeEnumeration.NumberLines Then
            LineColor = newColor
        End If
        If applyChangeTo = ColorChangeEnumeration.NumberLineLabels Then
            LineFontColor = newColor
        End If
    End Sub

    ''' <summary>
    ''' Reorders the exercises with a scrambled index list. For example, indices {2, 0, 1} give the
    ''' order set 2, set 0, set 1. Items are then rebuilt so each ExerciseIndex matches its new
    ''' position.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of NumberLinesDecimalsValueSet)(),
            newItems As New ItemCollection(),
            indices = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i = 0 To ValueSets.Count - 1
            ' Clones are taken before the original collection is cleared, so the source entries
            ' remain readable during the copy.
            newValueSets.Add(CType(ValueSets(indices(i)).Clone, NumberLinesDecimalsValueSet))
            newItems.Add(CType(Me.Items(indices(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        For Each vSet In newValueSets
            ValueSets.Add(CType(vSet.Clone, NumberLinesDecimalsValueSet))
        Next

        ' Items must be regenerated from the new order, or they would no longer line up with
        ' ValueSets.
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub
#End Region

#Region " Xml Translation Functions "
    ''' <summary>
    ''' Writes the set's settings, then the base content, then a ValueSets wrapper with one child
    ''' per value set; ReadElement looks for that wrapper by name.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vSet In ValueSets
            writer = vSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and base options, without any value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Restores the settings and base content, then appends one value set per child element of the
    ''' ValueSets wrapper.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        Dim copyIterator As XPathNodeIterator,
            valueSet As NumberLinesDecimalsValueSet

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            ' The trailing True includes the current node itself in the search; MoveNext positions
            ' on the first match.
            copyIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            copyIterator.MoveNext()
            copyIterator = copyIterator.Current.SelectChildren(XPathNodeType.Element)
            ' Skips the loop when the wrapper has no child elements.
            If copyIterator.Count > 0 Then
                While copyIterator.MoveNext()
                    valueSet = New NumberLinesDecimalsValueSet()

                    ' Each value set reads from its own element children; the parameter is reused
                    ' here because its first use has finished.
                    iterator = copyIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(iterator)

                    ValueSets.Add(valueSet)
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the settings written by WriteOptions and passes the rest to the base.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region

#Region " Edit Functions "
    ''' <summary>
    ''' Handles only exercise items of this set's type. After a successful edit, it replaces that
    ''' exercise's answer-bank entry with its newly formatted solution and returns True only in that
    ''' case.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim numberLine = TryCast(item, NumberLinesDecimalsExercise)

                If numberLine IsNot Nothing Then
                    If numberLine.Edit() Then
                        AnswerBank.ChangeAnswerBank(numberLine.ExerciseIndex, numberLine.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens the font dialog for the line labels. The colour option is hidden because LineFontColor
    ''' has its own entry, and True is returned only when OK is pressed.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean

        MyBase.EditElement1()
        Using fontDialog As New FormFontDialog()
            fontDialog.HideColorOption = True
            fontDialog.MyFont = LineFont
            If fontDialog.ShowDialog() = DialogResult.OK Then
                LineFont = fontDialog.MyFont
                Return True
            End If
        End Using

        Return False
    End Function
#End Region

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so _valueSets is replaced next to keep the copy
        ' from sharing the list.
        Dim retNumberLine = CType(MemberwiseClone(), NumberLinesDecimals)
        retNumberLine._valueSets = CType(ValueSets.Clone, TCollection(Of NumberLinesDecimalsValueSet))

        ' The copy is passed to the Clone overload that takes an object, and that result is what
        ' is returned.
        retNumberLine = CType(Clone(retNumberLine), NumberLinesDecimals)

        Return retNumberLine
    End Function

    ''' <summary>
    ''' Backing field for LineFont; assigning it directly would skip the update to EditLineFont.
    ''' </summary>
    Private _lineFont As Font
End Class

End Namespace
