Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Geometry.Pythagorean
    ''' <summary>
    ''' Worksheet of right triangles with two sides given and the third to find. The sides are
    ''' whole-number multiples of Pythagorean triples, so every answer is a whole number.
    ''' </summary>
    Public Class PythagoreanTheorem
        Inherits ValueSetExerciseSet(Of PythagoreanTheoremValueSet, PythagoreanTheoremExercise)

        ''' <summary>
        ''' The primitive triples (leg, leg, hypotenuse) the sides are drawn from.
        ''' </summary>
        Private Shared ReadOnly Triples As Integer(,) = {{3, 4, 5}, {5, 12, 13}, {8, 15, 17}, {7, 24, 25}, {20, 21, 29}, {12, 35, 37}, {9, 40, 41}}

        ''' <summary>
        ''' No side, the hypotenuse included, is longer than this.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 5, 100)>
        Public Property MaximumSide As Integer = 30

        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorMeasurementUnits), GetType(UITypeEditor))>
        Public Property MeasurementUnits As String = "cm"

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
        Public Property LineColor As Color = Color.Black

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            Dim currentProperty As PropertyEnumerator

            currentProperty = propGrid.AppendProperty(initialProperty, 5, "Maximum Side Length", Me, "MaximumSide", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the longest side (the hypotenuse) a triangle may have. Valid values: 5 to 100"

            currentProperty = propGrid.AppendProperty(initialProperty, 1, "Measurement Units", Me, "MeasurementUnits", "")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentProperty.Property.Comment = "Sets the unit of measurement."

            currentProperty = propGrid.AppendProperty(initialProperty, 1, "Line Color", Me, "LineColor", "")
            currentProperty.Property.Tag = PropertyTagEnumeration.Refresh
            currentProperty.Property.Comment = "The color used to display the lines in the triangle. Press the ellipsis button to display the color selection dialog."

            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ElementName = "Geometry.Pythagorean.PythagoreanTheorem"
            Name = "Pythagorean Theorem"
            Instructions.Text = "Find the length of the missing side."
            HasAnswerBank = True
            NumberOfExercises = 4
        End Sub

        ''' <summary>
        ''' Each exercise takes a triple whose hypotenuse fits MaximumSide (3-4-5 when none does),
        ''' times a multiplier that keeps it there; the legs go either way round, the right angle
        ''' either side, and any of the three sides may be the missing one.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim fitting As New List(Of Integer)
            For t As Integer = 0 To Triples.GetUpperBound(0)
                If Triples(t, 2) <= MaximumSide Then fitting.Add(t)
            Next
            If fitting.Count = 0 Then fitting.Add(0)

            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim t As Integer = fitting(MyRandom.Next(fitting.Count))
                Dim multiplier As Integer = MyRandom.Next(1, Math.Max(1, MaximumSide \ Triples(t, 2)) + 1)
                Dim valueSet As New PythagoreanTheoremValueSet
                Dim swap As Integer = MyRandom.Next(2)
                valueSet.Base = Triples(t, swap) * multiplier
                valueSet.Height = Triples(t, 1 - swap) * multiplier
                valueSet.ShapeType = CType(MyRandom.Next(2), PythagoreanTheoremValueSet.PythagoreanShapeTypes)
                valueSet.MissingSide = CType(MyRandom.Next(3), PythagoreanTheoremValueSet.PythagoreanMissingSides)
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' MeasurementUnits is a "|"-separated list; on generating and updating each value set
        ''' draws one entry.
        ''' </summary>
        Protected Overrides Sub ApplyOptions(ByVal drawAgain As Boolean)
            If Not drawAgain Then Exit Sub
            Dim units As String() = MeasurementUnits.Split("|"c)
            For Each valueSet As PythagoreanTheoremValueSet In ValueSets
                valueSet.MeasurementUnit = units(MyRandom.Next(units.Length))
            Next
        End Sub

        Protected Overrides Function CreateExercise(ByVal valueSet As PythagoreanTheoremValueSet) As PythagoreanTheoremExercise
            Return New PythagoreanTheoremExercise(valueSet)
        End Function

        ''' <summary>
        ''' Fraction parts use a font at 70 percent of the appearance font size.
        ''' </summary>
        Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As PythagoreanTheoremExercise)
            Dim font As Font = Appearance.MyFont
            exercise.RefreshStructureFormat(font, New Font(font.FontFamily, CSng(font.Size * 0.7), font.Style), Appearance.MyColor, Appearance.MyKeyColor, Me.LineColor)
        End Sub

    End Class
End Namespace
