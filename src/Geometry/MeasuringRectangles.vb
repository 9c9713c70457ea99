Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace Geometry
    ''' <summary>
    ''' Worksheet of rectangles drawn to size, to be measured with a ruler in quarter inches; the key
    ''' gives the width and height and, as chosen, the perimeter and the area.
    ''' </summary>
    Public Class MeasuringRectangles
        Inherits ExerciseSet

        ''' <summary>
        ''' Sides are whole quarter inches (25 hundredths of an inch).
        ''' </summary>
        Private Const QuarterInch As Integer = 25

        Private _valueSets As New TCollection(Of MeasuringRectanglesValueSet)

        Public ReadOnly Property ValueSets() As TCollection(Of MeasuringRectanglesValueSet)
            Get
                Return _valueSets
            End Get
        End Property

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

        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetResults()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetResults()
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
            SetResults()
            MyBase.ExerciseSetUpdate()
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
        Private Sub SetResults()
            For Each valueSet As MeasuringRectanglesValueSet In Me.ValueSets
                valueSet.Perimeter = Me.Perimeter
                valueSet.Area = Me.Area
            Next
        End Sub

        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To Me.ValueSets.Count - 1
                Dim exercise As New MeasuringRectanglesExercise(Me.ValueSets(i))
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Fraction parts use a font at 70 percent of the appearance font size.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim font As Font = Appearance.MyFont
            Dim reducedFont As New Font(font.FontFamily, CSng(font.Size * 0.7), font.Style)
            For Each item As MeasuringRectanglesExercise In Me.Items
                item.RefreshStructureFormat(font, reducedFont, Appearance.MyKeyColor)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                item.CalculateDimensions()
                item.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
            Dim scrambledValueSets As New TCollection(Of MeasuringRectanglesValueSet)
            For i As Integer = 0 To Me.ValueSets.Count - 1
                scrambledValueSets.Add(Me.ValueSets(scrambledIntegers(i)))
            Next
            _valueSets = scrambledValueSets
            CreateExercises()
            CreateStructure()
        End Sub

        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As MeasuringRectanglesValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Every child element of ValueSets is one value set.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            If Not valueSetsIterator.MoveNext() Then Exit Sub
            Dim childIterator As XPathNodeIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
            Me.ValueSets.Clear()
            Do While childIterator.MoveNext()
                Dim valueSet As New MeasuringRectanglesValueSet
                valueSet.ReadXml(childIterator)
                Me.ValueSets.Add(valueSet)
            Loop
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            Dim exercise As MeasuringRectanglesExercise = TryCast(item, MeasuringRectanglesExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim activity As MeasuringRectangles = CType(Me.MemberwiseClone, MeasuringRectangles)
            activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MeasuringRectanglesValueSet))
            activity = CType(MyBase.Clone(activity), MeasuringRectangles)
            Return activity
        End Function

    End Class
End Namespace
