Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Geometry
    ''' <summary>
    ''' Worksheet of solids (rectangular and triangular prisms, cylinders, cones and spheres) whose
    ''' volume or surface area is asked. ValueSets holds each exercise's random data; Items holds
    ''' the exercises built from it in the same order.
    ''' </summary>
    Public Class Volume
        Inherits ValueSetExerciseSet(Of VolumeValueSet, VolumeExercise)

        ''' <summary>
        ''' The ShapeType strings that VolumeExercise builds a solid from.
        ''' </summary>
        Private Shared ReadOnly Solids As String() = {"rectangularPrism", "cylinder", "cone", "sphere", "triangularPrism"}

        ''' <summary>
        ''' Task is copied onto every value set by ApplyOptions, including when drawAgain is False.
        ''' In the grid it is tagged ExerciseSetUpdate rather than ExerciseSetGenerate. The three
        ''' display strings label the enumeration values, in order, as radio buttons.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Volume", "Surface Area", "Volume and Surface Area")>
        Public Property Task As VolumeTaskEnumeration = VolumeTaskEnumeration.Volume

        ''' <summary>
        ''' GenerateNewData copies this onto each new value set. When it is Common, that method also
        ''' draws five numerator/denominator pairs per exercise.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("None", "Decimal", "Common")>
        Public Property FractionalValues As VolumeFractionalEnumeration = VolumeFractionalEnumeration.None

        ''' <summary>
        ''' Sizes are in hundredths of an inch as drawn on the page.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 400)>
        Public Property MinSize As Integer = 100

        ''' <summary>
        ''' This is the inclusive upper bound for the drawn width and height. GenerateNewData passes
        ''' MaxSize + 1 because Random.Next excludes its upper bound.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 400)>
        Public Property MaxSize As Integer = 160

        ''' <summary>
        ''' The value may list several units separated by "|". ApplyOptions splits it and gives each
        ''' value set one entry chosen at random.
        ''' </summary>
        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorMeasurementUnits), GetType(UITypeEditor))>
        Public Property MeasurementUnits As String = "cm"

        ''' <summary>
        ''' RefreshExerciseFormat passes this as the last argument to each exercise's
        ''' RefreshStructureFormat. Its grid row is tagged Refresh.
        ''' </summary>
        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
        Public Property LineColor As Color = Color.Black

        ''' <summary>
        ''' Rows are appended in a fixed order under the enumerator returned by
        ''' GetInitialProperties: Task, Fractional Values, Measurement Units, Line Color, then a
        ''' Size subcategory. GetFinalProperties must come after all of them.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' Fails before any grid call, so a Nothing grid never receives partial rows.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            Dim currentCategory As PropertyEnumerator

            currentCategory = propGrid.AppendProperty(initialProperty, 3, "Task", Me, "Task", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            currentCategory.Property.Value.Look = New PropertyRadioButtonLook
            ' The row height equals the number of displayed values, so each radio option gets its
            ' own line. The three strings in the Task attribute make this row three lines tall.
            currentCategory.Property.HeightMultiplier = currentCategory.Property.Value.GetDisplayedValues.Length
            ' The Tag records which kind of change the property triggers: ExerciseSetUpdate for
            ' Task and units, ExerciseSetGenerate for fractions and sizes, Refresh for line
            ' colour.
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentCategory.Property.Comment = "Sets the specific task for this activity."

            currentCategory = propGrid.AppendProperty(initialProperty, 3, "Fractional Values", Me, "FractionalValues", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            currentCategory.Property.Value.Look = New PropertyRadioButtonLook
            currentCategory.Property.HeightMultiplier = currentCategory.Property.Value.GetDisplayedValues.Length
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentCategory.Property.Comment = "Sets whether the values representing the solid dimensions include decimal or common fractions."

            currentCategory = propGrid.AppendProperty(initialProperty, 1, "Measurement Units", Me, "MeasurementUnits", "")
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentCategory.Property.Comment = "Sets the unit of measurement."

            currentCategory = propGrid.AppendProperty(initialProperty, 1, "Line Color", Me, "LineColor", "")
            currentCategory.Property.Tag = PropertyTagEnumeration.Refresh
            currentCategory.Property.Comment = "The color used to display the lines in the solid. Press the ellipsis button to display the color selection dialog."

            Dim currentProperty As PropertyEnumerator
            ' Minimum and Maximum sit in their own Size subcategory with up-down editors. Their 50
            ' to 400 range comes from the PropertyValidatorMinMax attributes on the properties.
            currentCategory = propGrid.AppendSubCategory(initialProperty, 1, "Size")
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, "MinSize", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the minimum width and height of the solids as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 400"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, "MaxSize", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the maximum width and height of the solids as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 400"

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' A new sheet starts with four exercises and an answer bank.
        ''' </summary>
        Public Sub New()
            ElementName = "Geometry.Volume"
            Name = "Volume"
            Instructions.Text = "Find the volume."
            HasAnswerBank = True
            NumberOfExercises = 4
        End Sub

        ''' <summary>
        ''' Each exercise takes one of the five solids, a drawn size from MinSize to MaxSize (depth
        ''' half of that), and a value per hundredth of an inch from 0.04 to 0.09, so a 100-wide
        ''' solid measures 4 to 9 units. Common fractions get proper, non-zero parts.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' The lower bound comes from CheckMinValue, which is given both MinSize and MaxSize.
            ' Every draw below uses this local in place of MinSize.
            Dim minSize As Integer = CheckMinValue(Me.MinSize, Me.MaxSize)
            ' Clearing first leaves ValueSets with exactly NumberOfExercises entries after the
            ' loop.
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New VolumeValueSet
                ' Random.Next(5) returns 0 to 4, so each of the five solids is equally likely.
                valueSet.ShapeType = Solids(MyRandom.Next(Solids.Length))
                valueSet.ShapeWidth = MyRandom.Next(minSize, Me.MaxSize + 1)
                valueSet.ShapeHeight = MyRandom.Next(minSize, Me.MaxSize + 1)
                ' Depth uses halved bounds with integer division. With the defaults 100 and 160,
                ' Next(50, 81) gives a depth from 50 to 80.
                valueSet.ShapeDepth = MyRandom.Next(minSize \ 2, Me.MaxSize \ 2 + 1)
                valueSet.UnitValueLow = 4
                valueSet.UnitValueHigh = 10
                ' Next(4, 10) returns 4 to 9, and times 0.01 that becomes 0.04 to 0.09. For
                ' example, 7 gives 0.07, so a drawn width of 120 measures 8.4 units.
                valueSet.ValuesAdjustment = CDec(MyRandom.Next(valueSet.UnitValueLow, valueSet.UnitValueHigh) * 0.01)
                valueSet.FractionalValues = Me.FractionalValues
                ' The five fraction pairs are filled only for Common. For None and Decimal they
                ' keep the value set's defaults.
                If Me.FractionalValues = VolumeFractionalEnumeration.Common Then
                    valueSet.Denominator1 = GetDenominator()
                    ' Next(1, d) returns 1 to d - 1, so the fraction is proper and non-zero. A
                    ' denominator of 2 always gives 1/2, and 8 gives 1/8 to 7/8.
                    valueSet.Numerator1 = MyRandom.Next(1, valueSet.Denominator1)
                    valueSet.Denominator2 = GetDenominator()
                    valueSet.Numerator2 = MyRandom.Next(1, valueSet.Denominator2)
                    valueSet.Denominator3 = GetDenominator()
                    valueSet.Numerator3 = MyRandom.Next(1, valueSet.Denominator3)
                    valueSet.Denominator4 = GetDenominator()
                    valueSet.Numerator4 = MyRandom.Next(1, valueSet.Denominator4)
                    valueSet.Denominator5 = GetDenominator()
                    valueSet.Numerator5 = MyRandom.Next(1, valueSet.Denominator5)
                End If
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' Every denominator is at least 2, so the callers' Next(1, d) always has at least one
        ''' value to return.
        ''' </summary>
        Private Function GetDenominator() As Integer
            Dim denominators As Integer() = {2, 3, 4, 6, 8}
            Return denominators(MyRandom.Next(denominators.Length))
        End Function

        ''' <summary>
        ''' Every value set takes the Task. MeasurementUnits is a "|"-separated list; on generating
        ''' and updating each value set draws one entry.
        ''' </summary>
        Protected Overrides Sub ApplyOptions(ByVal drawAgain As Boolean)
            ' The task is applied on every call, whether or not units are redrawn.
            For Each valueSet As VolumeValueSet In Me.ValueSets
                valueSet.Task = Me.Task
            Next
            ' Units are drawn again only when drawAgain is True. Otherwise each value set keeps
            ' the unit it was given before.
            If Not drawAgain Then Exit Sub
            ' A value with no "|" splits into one element, so every value set gets that same unit.
            Dim units As String() = MeasurementUnits.Split("|"c)
            For Each valueSet As VolumeValueSet In ValueSets
                valueSet.MeasurementUnit = units(MyRandom.Next(units.Length))
            Next
        End Sub

        ''' <summary>
        ''' The exercise is built from its value set alone.
        ''' </summary>
        Protected Overrides Function CreateExercise(ByVal valueSet As VolumeValueSet) As VolumeExercise
            Return New VolumeExercise(valueSet)
        End Function

        ''' <summary>
        ''' The dimension labels use a font at 70 percent of the appearance font size.
        ''' </summary>
        Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As VolumeExercise)
            ' The label font is 70 percent of the appearance font, so a 10-point font gives
            ' 7-point labels. A new Font is created on every refresh.
            Dim font As Font = Appearance.MyFont
            exercise.RefreshStructureFormat(font, New Font(font.FontFamily, CSng(font.Size * 0.7), font.Style), Appearance.MyColor, Appearance.MyKeyColor, Me.LineColor)
        End Sub

    End Class
End Namespace
