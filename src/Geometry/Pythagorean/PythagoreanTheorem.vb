Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Geometry.Pythagorean
    ''' <summary>
    ''' Worksheet of right triangles with two sides given and the third to find. The sides are
    ''' whole-number multiples of Pythagorean triples, so every answer is a whole number.
    ''' </summary>
    Public Class PythagoreanTheorem
        Inherits ExerciseSet

        ''' <summary>
        ''' The primitive triples (leg, leg, hypotenuse) the sides are drawn from.
        ''' </summary>
        Private Shared ReadOnly Triples As Integer(,) = {{3, 4, 5}, {5, 12, 13}, {8, 15, 17}, {7, 24, 25}, {20, 21, 29}, {12, 35, 37}, {9, 40, 41}}

        Private _valueSets As New TCollection(Of PythagoreanTheoremValueSet)

        Public ReadOnly Property ValueSets() As TCollection(Of PythagoreanTheoremValueSet)
            Get
                Return _valueSets
            End Get
        End Property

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

        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetMeasurementUnits()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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
            SetMeasurementUnits()
            MyBase.ExerciseSetUpdate()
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
        ''' MeasurementUnits is a "|"-separated list; each value set draws one entry.
        ''' </summary>
        Private Sub SetMeasurementUnits()
            Dim units As String() = MeasurementUnits.Split("|"c)
            For Each valueSet As PythagoreanTheoremValueSet In ValueSets
                valueSet.MeasurementUnit = units(MyRandom.Next(units.Length))
            Next
        End Sub

        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To Me.ValueSets.Count - 1
                Dim exercise As New PythagoreanTheoremExercise(Me.ValueSets(i))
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
            For Each item As PythagoreanTheoremExercise In Me.Items
                item.RefreshStructureFormat(font, reducedFont, Appearance.MyColor, Appearance.MyKeyColor, Me.LineColor)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                item.CalculateDimensions()
                item.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
            Dim scrambledValueSets As New TCollection(Of PythagoreanTheoremValueSet)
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
            For Each valueSet As PythagoreanTheoremValueSet In Me.ValueSets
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
                Dim valueSet As New PythagoreanTheoremValueSet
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
            Dim exercise As PythagoreanTheoremExercise = TryCast(item, PythagoreanTheoremExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim activity As PythagoreanTheorem = CType(Me.MemberwiseClone, PythagoreanTheorem)
            activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of PythagoreanTheoremValueSet))
            activity = CType(MyBase.Clone(activity), PythagoreanTheorem)
            Return activity
        End Function

    End Class
End Namespace
