' Builds perimeter-and-area exercises from settings edited in a property grid, and saves both
' settings and generated data to XML. ExerciseSetGenerate runs the main path: GenerateNewData
' fills ValueSets with random shape records, SetTask and SetMeasurementUnits stamp each record,
' CreateExercises wraps each record in a PerimeterAreaExercise, and CreateStructure builds their
' layout. ValueSets is the source data, and Items is always rebuilt from it by position. That
' shared index is what EditItem later uses to update the answer bank. After loading, ReadElement
' fills ValueSets and SetupAfterOpen rebuilds the exercises from them without new random data.
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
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
Imports ZallaLor.MathResourceStudio6.Structures
Imports VisualHint.SmartPropertyGrid
Imports Utilities = ZallaLor.MathResourceStudio6.MyMath.Utilities

Namespace Geometry
    Public Class PerimeterArea
        Inherits ExerciseSet

        ''' <summary>
        ''' Holds one record per exercise. Items is rebuilt from this collection in the same order,
        ''' so position i here matches ExerciseIndex i there.
        ''' </summary>
        Private _valueSets As New TCollection(Of PerimeterAreaValueSet)
        Private _task As PerimeterAreaTaskEnumeration = PerimeterAreaTaskEnumeration.PerimeterArea
        Private _polygons As PerimeterAreaPolygonEnumerations = PerimeterAreaPolygonEnumerations.Rectangles
        Private _showHeight As Boolean
        Private _unitSize As PerimeterAreaUnitSizeEnumeration = PerimeterAreaUnitSizeEnumeration.Small
        Private _fractionalValues As PerimeterAreaFractionalEnumeration = PerimeterAreaFractionalEnumeration.None
        Private _perimeter As Boolean
        Private _area As Boolean
        ''' <summary>
        ''' Width and height bounds are in hundredths of an inch, per the grid help text.
        ''' GenerateNewData draws each shape's size between the matching min and max, both
        ''' inclusive.
        ''' </summary>
        Private _maxWidth As Integer = 200
        Private _minWidth As Integer = 100
        Private _maxHeight As Integer = 200
        Private _minHeight As Integer = 100
        Private _measurementUnits As String = "cm"
        Private _lineColor As Color = Color.Black

        ''' <summary>
        ''' Has no setter, so callers change contents through the collection itself. Clone is the
        ''' only place the field is swapped for another collection.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of PerimeterAreaValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Tagged ExerciseSetUpdate in GetProperties. ExerciseSetUpdate copies the value into every
        ''' value set through SetTask without drawing new shapes.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Perimeter", "Area", "Perimeter and Area")> Public Property Task() As PerimeterAreaTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal Value As PerimeterAreaTaskEnumeration)
                _task = Value
            End Set
        End Property

        ''' <summary>
        ''' Treated as a bit flag set: GetSelectedPolygons tests each member with And. When no flag
        ''' is set, it falls back to rectangles.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Rectangles", "Right Triangles", "Equilateral Triangles", "Isosceles Triangles", "Scalene Triangles", "L Shapes", "Parallelograms", "Trapezoids")> Public Property Polygons() As PerimeterAreaPolygonEnumerations
            Get
                Return _polygons
            End Get
            Set(ByVal Value As PerimeterAreaPolygonEnumerations)
                _polygons = Value
            End Set
        End Property

        ''' <summary>
        ''' Not stored in the value sets. RefreshStructure passes it straight to each exercise's
        ''' RefreshStructureFormat, so a change only needs a refresh.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property ShowHeight() As Boolean
            Get
                Return _showHeight
            End Get
            Set(ByVal Value As Boolean)
                _showHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' GetUnitValueLow and GetUnitValueHigh map this to a range. Small gives 4 to 10, Medium 10
        ''' to 20, and Large 20 to 48.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Small", "Medium", "Large")> Public Property UnitSize() As PerimeterAreaUnitSizeEnumeration
            Get
                Return _unitSize
            End Get
            Set(ByVal Value As PerimeterAreaUnitSizeEnumeration)
                _unitSize = Value
            End Set
        End Property

        ''' <summary>
        ''' Copied into each value set. Only Common causes GenerateNewData to draw the four
        ''' numerator and denominator pairs.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("None", "Decimal", "Common")> Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
            Get
                Return _fractionalValues
            End Get
            Set(ByVal Value As PerimeterAreaFractionalEnumeration)
                _fractionalValues = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property Perimeter() As Boolean
            Get
                Return _perimeter
            End Get
            Set(ByVal Value As Boolean)
                _perimeter = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property Area() As Boolean
            Get
                Return _area
            End Get
            Set(ByVal Value As Boolean)
                _area = Value
            End Set
        End Property

        ''' <summary>
        ''' The validator bounds each size setting to 50 through 1000 on its own. The min/max pair
        ''' is only reconciled later, by CheckMinValue in GenerateNewData.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)> Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal Value As Integer)
                _maxWidth = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)> Public Property MinWidth() As Integer
            Get
                Return _minWidth
            End Get
            Set(ByVal Value As Integer)
                _minWidth = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)> Public Property MaxHeight() As Integer
            Get
                Return _maxHeight
            End Get
            Set(ByVal Value As Integer)
                _maxHeight = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1000)> Public Property MinHeight() As Integer
            Get
                Return _minHeight
            End Get
            Set(ByVal Value As Integer)
                _minHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' May list several units separated by '|'. SetMeasurementUnits picks one of them at random
        ''' for each value set.
        ''' </summary>
        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorMeasurementUnits), GetType(UITypeEditor))> Public Property MeasurementUnits() As String
            Get
                Return _measurementUnits
            End Get
            Set(ByVal value As String)
                _measurementUnits = value
            End Set
        End Property

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()> Public Property LineColor() As Color
            Get
                Return _lineColor
            End Get
            Set(ByVal value As Color)
                _lineColor = value
            End Set
        End Property

        ''' <summary>
        ''' Registers every editable setting with the grid in display order. Each property is tagged
        ''' with the rebuild level it needs: a full regenerate, an update or a refresh. A null grid
        ''' throws before anything is appended.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim initialProperty As PropertyEnumerator = Nothing
            Dim currentCategory As PropertyEnumerator = Nothing

            'Initial properties
            initialProperty = GetInitialProperties(propGrid)

            'General category
            currentCategory = propGrid.AppendProperty(initialProperty, 3, "Task", Me, "Task", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            currentCategory.Property.Value.Look = New PropertyRadioButtonLook
            ' Radio-button and checkbox rows are sized to their number of displayed choices so
            ' every option is visible. Task, for example, shows three rows.
            currentCategory.Property.HeightMultiplier = currentCategory.Property.Value.GetDisplayedValues.Length
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentCategory.Property.Comment = "Sets the specific task for this activity."
            currentCategory = propGrid.AppendProperty(initialProperty, 2, "Polygons", Me, "Polygons", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            currentCategory.Property.Value.Look = New PropertyCheckboxLook
            currentCategory.Property.HeightMultiplier = currentCategory.Property.Value.GetDisplayedValues.Length
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentCategory.Property.Comment = "Sets the polygons for the activity. NOTE: If no polygons are selected, the activity will default to the rectangle."
            currentCategory = propGrid.AppendProperty(initialProperty, 2, "Show Height for Area", Me, "ShowHeight", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            currentCategory.Property.Value.Look = New PropertyCheckboxLook
            currentCategory.Property.Tag = PropertyTagEnumeration.Refresh
            currentCategory.Property.Comment = "Determines whether additional height (altitude) value is provided to assist in area calculations."
            currentCategory = propGrid.AppendProperty(initialProperty, 3, "Unit Size", Me, "UnitSize", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            currentCategory.Property.Value.Look = New PropertyRadioButtonLook
            currentCategory.Property.HeightMultiplier = currentCategory.Property.Value.GetDisplayedValues.Length
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentCategory.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."
            currentCategory = propGrid.AppendProperty(initialProperty, 3, "Fractional Values", Me, "FractionalValues", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            currentCategory.Property.Value.Look = New PropertyRadioButtonLook
            currentCategory.Property.HeightMultiplier = currentCategory.Property.Value.GetDisplayedValues.Length
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentCategory.Property.Comment = "Sets whether the values representing the polygon dimensions include decimal or common fractions. Note that triangles, parallelograms, and trapezoids will necessarily almost always have fractional values for the hypotenuse sides."
            currentCategory = propGrid.AppendProperty(initialProperty, 1, "Measurement Units", Me, "MeasurementUnits", "")
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentCategory.Property.Comment = "Sets the unit of measurement."
            currentCategory = propGrid.AppendProperty(initialProperty, 1, "Line Color", Me, "LineColor", "")
            currentCategory.Property.Tag = PropertyTagEnumeration.Refresh
            currentCategory.Property.Comment = "The color used to display the lines in the shape. Press the ellipsis button to display the color selection dialog."

            Dim currentProperty As PropertyEnumerator = Nothing

            'Width category
            currentCategory = propGrid.AppendSubCategory(initialProperty, 1, "Width")
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, "MinWidth", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, "MaxWidth", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"

            'Height category
            currentCategory = propGrid.AppendSubCategory(initialProperty, 1, "Height")
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, "MinHeight", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, "MaxHeight", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1000"

            ' Called last so the shared trailing properties appear after this set's own entries.
            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ' ElementName becomes the outer XML element name in WriteElement.
            ElementName = "Geometry.PerimeterArea"
            Name = "Perimeter and Area"
            Instructions.Text = "Find the perimeter and area."
            HasAnswerBank = True
        End Sub

        Public Overrides Sub ExerciseSetGenerate()
            ' Order matters. Value sets must exist before SetTask and SetMeasurementUnits stamp
            ' them. Exercises are then built from the stamped sets, and structure from the
            ' exercises, before the base class finishes.
            GenerateNewData()
            SetTask()
            SetMeasurementUnits()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' Keeps the loaded value sets, so shapes and their chosen units are not redrawn. Only
            ' the current Task is reapplied before exercises and their structure are rebuilt and
            ' formatted.
            SetTask()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            ' Only reformats the existing exercises. No value sets or exercises are recreated.
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            ' Re-stamps the task and re-picks the units at random for each existing value set.
            ' Shapes and sizes stay as they are.
            SetTask()
            SetMeasurementUnits()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Draws NumberOfExercises random value sets, retrying each one up to 1001 times to avoid a
        ''' repeat. Local copies of the bounds are taken so CheckMinValue can adjust them without
        ''' touching the properties.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim valueSet As PerimeterAreaValueSet
            Dim currentCount As Integer

            Dim minWidth As Integer = Me.MinWidth
            Dim maxWidth As Integer = Me.MaxWidth
            Dim minHeight As Integer = Me.MinHeight
            Dim maxHeight As Integer = Me.MaxHeight
            Dim unitValueLow As Integer = GetUnitValueLow()
            Dim unitValueHigh As Integer = GetUnitValueHigh()
            Dim selectedPolygons As ArrayList = New ArrayList
            selectedPolygons = GetSelectedPolygons()
            If selectedPolygons.Count = 0 Then Exit Sub
            Dim selectPolygon As Integer
            Dim polygonString As String = String.Empty

            ' Minimums are passed through CheckMinValue together with their maximums before they
            ' are used as lower bounds for Random.Next.
            minWidth = CheckMinValue(minWidth, maxWidth)
            minHeight = CheckMinValue(minHeight, maxHeight)
            ' Duplicate checks only compare against sets accepted in this run, so the list and
            ' counter are reset first.
            Me.ValueSets.Clear()
            Me.DuplicateCount = 0
            For i As Integer = 0 To Me.NumberOfExercises - 1
                currentCount = 0
                ' Attempts run with currentCount 0 through 1000. A non-duplicate exits at once. On
                ' the attempt where currentCount is 1000, a duplicate is kept anyway and counted,
                ' and the increment to 1001 ends the loop.
                Do
                    valueSet = New PerimeterAreaValueSet

                    ' Picks one entry from the selected shape keys. Right triangles and L shapes
                    ' add two keys each, so with Rectangles and RightTriangles selected, two of
                    ' the three entries are triangles.
                    selectPolygon = GetRandomInteger(0, selectedPolygons.Count)
                    polygonString = selectedPolygons(selectPolygon).ToString()
                    valueSet.ShapeType = polygonString
                    ' Random.Next excludes its upper bound, hence the + 1. Bounds of 100 and 200
                    ' give 101 possible widths.
                    valueSet.ShapeWidth = Me.MyRandom.Next(minWidth, maxWidth + 1)
                    valueSet.ShapeHeight = Me.MyRandom.Next(minHeight, maxHeight + 1)
                    ' Next(3, 7) returns 3 to 6, so each cut fraction is 0.3, 0.4, 0.5 or 0.6.
                    valueSet.CutVertical = CDec(Me.MyRandom.Next(3, 7) * 0.1)
                    valueSet.CutHorizontal = CDec(Me.MyRandom.Next(3, 7) * 0.1)
                    valueSet.UnitValueLow = unitValueLow
                    valueSet.UnitValueHigh = unitValueHigh
                    ' The upper bound is exclusive here with no + 1. Small gives 4 to 9, which
                    ' becomes 0.04 to 0.09; Large gives 0.20 to 0.47.
                    valueSet.ValuesAdjustment = CDec(Me.MyRandom.Next(unitValueLow, unitValueHigh) * 0.01)
                    valueSet.FractionalValues = Me.FractionalValues
                    If Me.FractionalValues = PerimeterAreaFractionalEnumeration.Common Then
                        valueSet.Denominator1 = GetDenominator()
                        ' Numerators run from 1 to denominator − 1, so each fraction is proper. A
                        ' denominator of 4 allows 1/4, 2/4 or 3/4, with no reduction done here.
                        valueSet.Numerator1 = Me.MyRandom.Next(1, valueSet.Denominator1)
                        valueSet.Denominator2 = GetDenominator()
                        valueSet.Numerator2 = Me.MyRandom.Next(1, valueSet.Denominator2)
                        valueSet.Denominator3 = GetDenominator()
                        valueSet.Numerator3 = Me.MyRandom.Next(1, valueSet.Denominator3)
                        valueSet.Denominator4 = GetDenominator()
                        valueSet.Numerator4 = Me.MyRandom.Next(1, valueSet.Denominator4)
                    End If
                    If Not IsDuplicate(valueSet) Then
                        Me.ValueSets.Add(valueSet)
                        Exit Do
                    ElseIf currentCount = 1000 Then
                        Me.ValueSets.Add(valueSet)
                        Me.DuplicateCount += 1
                    End If
                    currentCount += 1
                Loop Until currentCount > 1000
            Next

            ' Turned on whenever at least one duplicate had to be accepted. It is never turned off
            ' in this method.
            If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Two sets count as equal when shape type, width, height and values adjustment all match.
        ''' Cut positions, fractions and units are ignored. The non-short-circuit And evaluates all
        ''' four comparisons.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As PerimeterAreaValueSet) As Boolean
            For i As Integer = 0 To Me.ValueSets.Count - 1
                If Me.ValueSets(i).ShapeType = valueSet.ShapeType And Me.ValueSets(i).ShapeWidth = valueSet.ShapeWidth _
                        And Me.ValueSets(i).ShapeHeight = valueSet.ShapeHeight And Me.ValueSets(i).ValuesAdjustment = valueSet.ValuesAdjustment Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' Lower bound of the values-adjustment draw. An unmatched size returns 0, and with a high
        ''' of 0 as well, Next(0, 0) yields 0.
        ''' </summary>
        Private Function GetUnitValueLow() As Integer
            Select Case Me.UnitSize
                Case PerimeterAreaUnitSizeEnumeration.Small : Return 4
                Case PerimeterAreaUnitSizeEnumeration.Medium : Return 10
                Case PerimeterAreaUnitSizeEnumeration.Large : Return 20
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>
        ''' Exclusive upper bound of the same draw, so the listed value itself is never produced.
        ''' </summary>
        Private Function GetUnitValueHigh() As Integer
            Select Case Me.UnitSize
                Case PerimeterAreaUnitSizeEnumeration.Small : Return 10
                Case PerimeterAreaUnitSizeEnumeration.Medium : Return 20
                Case PerimeterAreaUnitSizeEnumeration.Large : Return 48
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>
        ''' Chooses among the denominators 2, 3, 4, 6 and 8. Case Else returns 2 if the random index
        ''' falls outside 0 to 4.
        ''' </summary>
        Private Shared Function GetDenominator() As Integer
            Select Case GetRandomInteger(0, 5)
                Case 0 : Return 2
                Case 1 : Return 3
                Case 2 : Return 4
                Case 3 : Return 6
                Case 4 : Return 8
                Case Else : Return 2
            End Select
        End Function

        ''' <summary>
        ''' Turns the polygon flags into the shape-key strings stored in ShapeType. Each set flag
        ''' adds its keys in a fixed order. The list is never returned empty because rectangle is
        ''' the fallback.
        ''' </summary>
        Private Function GetSelectedPolygons() As ArrayList
            Dim shapes As New ArrayList
            Dim t As Integer = CInt(Me.Polygons)

            If (Me.Polygons And PerimeterAreaPolygonEnumerations.Rectangles) = PerimeterAreaPolygonEnumerations.Rectangles Then shapes.Add("rectangle")
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.RightTriangles) = PerimeterAreaPolygonEnumerations.RightTriangles Then
                shapes.Add("triangleRight")
                shapes.Add("triangleRightFlip")
            End If
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.EquilateralTriangles) = PerimeterAreaPolygonEnumerations.EquilateralTriangles Then shapes.Add("triangleEquilateral")
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.IsoscelesTriangles) = PerimeterAreaPolygonEnumerations.IsoscelesTriangles Then shapes.Add("triangleIsosceles")
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.ScaleneTriangles) = PerimeterAreaPolygonEnumerations.ScaleneTriangles Then shapes.Add("triangleScalene")
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.LShapes) = PerimeterAreaPolygonEnumerations.LShapes Then
                shapes.Add("shapeLA")
                shapes.Add("shapeLB")
            End If
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.Parallelograms) = PerimeterAreaPolygonEnumerations.Parallelograms Then shapes.Add("parallelogram")
            If (Me.Polygons And PerimeterAreaPolygonEnumerations.Trapezoids) = PerimeterAreaPolygonEnumerations.Trapezoids Then shapes.Add("trapezoid")

            If shapes.Count = 0 Then shapes.Add("rectangle")

            Return shapes
        End Function

        ''' <summary>
        ''' Overwrites the task on every value set with the current setting.
        ''' </summary>
        Private Sub SetTask()
            For Each valueSet As PerimeterAreaValueSet In Me.ValueSets
                valueSet.Task = Me.Task
            Next
        End Sub

        ''' <summary>
        ''' Splits the unit list on '|'. "cm|m" gives two choices, so exercises can mix units. A
        ''' string with no '|' yields one element, which is always chosen.
        ''' </summary>
        Private Sub SetMeasurementUnits()
            Dim units As String() = (MeasurementUnits.Split("|"c))
            Dim numbers As Integer = units.Length
            Dim randomNumber As Integer
            For Each valueSet As PerimeterAreaValueSet In ValueSets
                randomNumber = MyRandom.Next(numbers)
                valueSet.MeasurementUnit = units(randomNumber)
            Next
        End Sub

        ''' <summary>
        ''' Discards current items and creates one exercise per value set. The exercise's index ties
        ''' it to its value set and to its answer bank position.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()
            Dim exercise As PerimeterAreaExercise
            For i As Integer = 0 To Me.ValueSets.Count - 1
                exercise = New PerimeterAreaExercise(Me.ValueSets(i))
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Asks each exercise to build its own structure from its value set. Runs after
        ''' CreateExercises in every caller here.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Derives a smaller font for exercise numbers at 70 percent of the appearance font, so 12
        ''' pt becomes 8.4 pt. Formatting is applied before CalculateDimensions, then answer lines
        ''' are set. The derived font is created here and disposed after the loop.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim unitFont As Font = Appearance.MyFont
            Dim unitSize As Single = CSng(unitFont.Size * 0.7)
            Dim exerciseNumberFont As New Font(unitFont.FontFamily, unitSize, unitFont.Style)
            ' Casts every item to PerimeterAreaExercise, which holds because CreateExercises is
            ' the only place shown that fills Items.
            For Each item As PerimeterAreaExercise In Me.Items
                item.RefreshStructureFormat(unitFont, exerciseNumberFont, Appearance.MyColor, Appearance.MyKeyColor, Me.LineColor, Me.ShowHeight)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                item.CalculateDimensions()
                item.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
            exerciseNumberFont.Dispose()
        End Sub

        ''' <summary>
        ''' Reorders value sets by the index order from GetScrambledIntegers, then rebuilds
        ''' exercises from them. ExerciseIndex is renumbered 0 to n − 1 in the new order.
        ''' RefreshStructure is not called here.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim scrambledValueSets As New TCollection(Of PerimeterAreaValueSet)
            Dim scrambledItems As New ItemCollection
            Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
            For i As Integer = 0 To Me.ValueSets.Count - 1
                scrambledValueSets.Add(CType(Me.ValueSets(scrambledIntegers(i)).Clone, PerimeterAreaValueSet))
                scrambledItems.Add(CType(Me.Items(scrambledIntegers(i)).Clone, Exercise))
            Next

            ' Value sets are cloned into the temporary list and cloned again on the way back, so
            ' the stored sets are fresh copies.
            Me.ValueSets.Clear()
            Me.Items.Clear()

            For Each valueSet As PerimeterAreaValueSet In scrambledValueSets
                Me.ValueSets.Add(CType(valueSet.Clone, PerimeterAreaValueSet))
            Next
            Me.CreateExercises()
            Me.CreateStructure()
        End Sub

        ''' <summary>
        ''' Layout: an element named ElementName in the namespace, then the General properties, then
        ''' base content, then a ValueSets element holding each set's own XML. ReadElement expects
        ''' this same shape.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As PerimeterAreaValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes only settings and base options. Unlike WriteElement, no value sets are included.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Reads settings, then finds the first ValueSets descendant. Each child element is one
        ''' value set, whose own child elements go to ReadXml. Sets are appended to whatever
        ''' ValueSets already holds, in file order.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)
                Dim iteratorCopy As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                iteratorCopy.MoveNext()
                iteratorCopy = iteratorCopy.Current.SelectChildren(XPathNodeType.Element)
                If iteratorCopy.Count > 0 Then
                    Dim valueSet As PerimeterAreaValueSet
                    Dim valueSetIterator As XPathNodeIterator
                    Do While iteratorCopy.MoveNext
                        valueSet = New PerimeterAreaValueSet
                        valueSetIterator = iteratorCopy.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(valueSetIterator)
                        Me.ValueSets.Add(valueSet)
                    Loop
                End If
            End If
        End Sub

        ''' <summary>
        ''' Counterpart of WriteOptions: restores settings only, with no value sets.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when the item is a PerimeterAreaExercise and its Edit reports a
        ''' change. The answer bank entry at that exercise's index is then replaced with its new
        ''' formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As PerimeterAreaExercise = TryCast(item, PerimeterAreaExercise)
                    If Not exercise Is Nothing Then
                        If exercise.Edit() Then
                            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone would leave both objects sharing one value-set collection, so the clone
        ''' gets its own cloned collection before the base class completes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim activity As PerimeterArea = CType(Me.MemberwiseClone, PerimeterArea)
            activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of PerimeterAreaValueSet))
            activity = CType(MyBase.Clone(activity), PerimeterArea)
            Return activity
        End Function

    End Class
End Namespace
