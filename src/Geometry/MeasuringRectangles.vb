Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

Namespace Geometry
    ''' <summary>
    ''' Worksheet of rectangles drawn to size, to be measured with a ruler in quarter inches; the key
    ''' gives the width and height and, as chosen, the perimeter and the area.
    ''' </summary>
    Public Class MeasuringRectangles
        Inherits ValueSetExerciseSet(Of MeasuringRectanglesValueSet, MeasuringRectanglesExercise)

        ''' <summary>
        ''' Sides are whole quarter inches (25 hundredths of an inch).
        ''' </summary>
        Private Const QuarterInch As Integer = 25

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property Perimeter As Boolean = True

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property Area As Boolean = True

        ''' <summary>
        ''' Widths and heights are in hundredths of an inch.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 600)>
        Public Property MinWidth As Integer = 150

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 600)>
        Public Property MaxWidth As Integer = 300

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 600)>
        Public Property MinHeight As Integer = 100

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 600)>
        Public Property MaxHeight As Integer = 200

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            Dim currentCategory As PropertyEnumerator
            Dim currentProperty As PropertyEnumerator

            currentCategory = propGrid.AppendProperty(initialProperty, 2, "Perimeter", Me, "Perimeter", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            currentCategory.Property.Value.Look = New PropertyCheckboxLook
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentCategory.Property.Comment = "Determines whether the perimeter of each rectangle is asked."

            currentCategory = propGrid.AppendProperty(initialProperty, 2, "Area", Me, "Area", "")
            currentCategory.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            currentCategory.Property.Value.Look = New PropertyCheckboxLook
            currentCategory.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            currentCategory.Property.Comment = "Determines whether the area of each rectangle is asked."

            currentCategory = propGrid.AppendSubCategory(initialProperty, 1, "Width")
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, "MinWidth", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the minimum width of the rectangles in 100ths of an inch (25 = 1/4 inch). Valid values: 50 to 600"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, "MaxWidth", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the maximum width of the rectangles in 100ths of an inch (25 = 1/4 inch). Valid values: 50 to 600"

            currentCategory = propGrid.AppendSubCategory(initialProperty, 1, "Height")
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, "MinHeight", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the minimum height of the rectangles in 100ths of an inch (25 = 1/4 inch). Valid values: 50 to 600"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, "MaxHeight", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the maximum height of the rectangles in 100ths of an inch (25 = 1/4 inch). Valid values: 50 to 600"

            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ElementName = "Geometry.MeasuringRectangles"
            Name = "Measuring Rectangles"
            Instructions.Text = "Measure each rectangle in inches. Find its perimeter and area."
            HasAnswerBank = True
            NumberOfExercises = 4
        End Sub

        ''' <summary>
        ''' Each side is a whole number of quarter inches from its minimum to its maximum (a minimum
        ''' above the maximum is brought down to it), so the defaults give widths of 1 1/2 to 3 inches.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim minWidth As Integer = CheckMinValue(Me.MinWidth, Me.MaxWidth)
            Dim minHeight As Integer = CheckMinValue(Me.MinHeight, Me.MaxHeight)
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New MeasuringRectanglesValueSet
                valueSet.BaseWidth = QuarterInches(minWidth, Me.MaxWidth) / 100D
                valueSet.BaseHeight = QuarterInches(minHeight, Me.MaxHeight) / 100D
                valueSet.SetDimensions()
                valueSet.CalculatePerimeterArea()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' A random multiple of a quarter inch from low to high, or the nearest one above low when
        ''' none lies between them.
        ''' </summary>
        Private Function QuarterInches(low As Integer, high As Integer) As Integer
            Dim first As Integer = (low + QuarterInch - 1) \ QuarterInch
            Dim last As Integer = Math.Max(first, high \ QuarterInch)
            Return MyRandom.Next(first, last + 1) * QuarterInch
        End Function

        ''' <summary>
        ''' The Perimeter and Area choices are copied into every value set.
        ''' </summary>
        Protected Overrides Sub ApplyOptions(ByVal drawAgain As Boolean)
            For Each valueSet As MeasuringRectanglesValueSet In Me.ValueSets
                valueSet.Perimeter = Me.Perimeter
                valueSet.Area = Me.Area
            Next
        End Sub

        Protected Overrides Function CreateExercise(ByVal valueSet As MeasuringRectanglesValueSet) As MeasuringRectanglesExercise
            Return New MeasuringRectanglesExercise(valueSet)
        End Function

        ''' <summary>
        ''' Fraction parts use a font at 70 percent of the appearance font size.
        ''' </summary>
        Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As MeasuringRectanglesExercise)
            Dim font As Font = Appearance.MyFont
            exercise.RefreshStructureFormat(font, New Font(font.FontFamily, CSng(font.Size * 0.7), font.Style), Appearance.MyKeyColor)
        End Sub

    End Class
End Namespace
