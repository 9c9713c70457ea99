Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
    ''' <summary>
    ''' Worksheet of compound-interest word problems: each asks for the interest or the balance,
    ''' from whole-number rates and years and interest compounded annually, semiannually,
    ''' quarterly or monthly.
    ''' </summary>
    Public Class CompoundInterest
        Inherits ExerciseSet

        ''' <summary>
        ''' The templates with the value set's SolveFor each asks for (0 interest, 4 balance).
        ''' </summary>
        Private Shared ReadOnly Templates As String() = {
            "<p> is invested at <r> per year compounded <c>. How much interest does it earn in <t>?",
            "<p> is invested at <r> per year compounded <c>. What is the balance after <t>?"}
        Private Shared ReadOnly TemplateSolveFor As Integer() = {0, 4}

        Private _valueSets As New TCollection(Of CompoundInterestValueSet)

        Public ReadOnly Property ValueSets() As TCollection(Of CompoundInterestValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000000)>
        Public Property MinPrincipal As Integer = 100

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000000)>
        Public Property MaxPrincipal As Integer = 5000

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property PrincipalShowCents As Boolean

        ''' <summary>
        ''' Yearly rates in whole percents.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)>
        Public Property MinRate As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)>
        Public Property MaxRate As Integer = 10

        ''' <summary>
        ''' Times in whole years.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MinTime As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MaxTime As Integer = 5

        ''' <summary>
        ''' Whether the compounding (annually, semiannually, quarterly or monthly) is drawn for each
        ''' problem; otherwise it is annual.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property MixedCompounding As Boolean = True

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            AppendRange(propGrid, initialProperty, "Principal", "MinPrincipal", "MaxPrincipal", "the amount invested, in whole currency units. Valid values: 1 to 1000000")
            Dim showCents As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 2, "Principal Shows Cents", Me, "PrincipalShowCents", "")
            showCents.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            showCents.Property.Value.Look = New PropertyCheckboxLook
            showCents.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            showCents.Property.Comment = "Determines whether the principal includes cents."
            AppendRange(propGrid, initialProperty, "Rate", "MinRate", "MaxRate", "the yearly interest rate in percent. Valid values: 1 to 50")
            AppendRange(propGrid, initialProperty, "Time", "MinTime", "MaxTime", "the time in years. Valid values: 1 to 9")
            Dim mixed As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 2, "Mixed Compounding", Me, "MixedCompounding", "")
            mixed.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            mixed.Property.Value.Look = New PropertyCheckboxLook
            mixed.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            mixed.Property.Comment = "Determines whether interest is compounded annually, semiannually, quarterly or monthly, drawn for each problem. When unchecked it is compounded annually."
            GetFinalProperties(propGrid)
        End Sub

        Private Sub AppendRange(propGrid As PropertyGrid, parent As PropertyEnumerator, category As String, minName As String, maxName As String, comment As String)
            Dim currentCategory As PropertyEnumerator = propGrid.AppendSubCategory(parent, 1, category)
            Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, minName, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the smallest value of " & comment
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, maxName, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the largest value of " & comment
        End Sub

        Public Sub New()
            ElementName = "ConsumerMath.CompoundInterest"
            Name = "Compound Interest"
            Instructions.Text = "Solve each problem."
            HasAnswerBank = True
            NumberOfExercises = 5
        End Sub

        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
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

        ''' <summary>
        ''' The templates are taken in turn, so both unknowns come up; principal, rate and time are
        ''' drawn from their ranges (a minimum above its maximum comes down to it).
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim minPrincipal As Integer = CheckMinValue(Me.MinPrincipal, Me.MaxPrincipal)
            Dim minRate As Integer = CheckMinValue(Me.MinRate, Me.MaxRate)
            Dim minTime As Integer = CheckMinValue(Me.MinTime, Me.MaxTime)
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New CompoundInterestValueSet
                valueSet.ItemIndex = i
                valueSet.SolveFor = TemplateSolveFor(i Mod Templates.Length)
                valueSet.ProblemTemplate = Templates(i Mod Templates.Length)
                If Me.MixedCompounding Then valueSet.CompoundingRate = MyRandom.Next(4)
                valueSet.PrincipalShowCents = Me.PrincipalShowCents
                valueSet.Principal = MyRandom.Next(minPrincipal, Me.MaxPrincipal + 1)
                If Me.PrincipalShowCents Then valueSet.Principal += MyRandom.Next(100) / 100D
                valueSet.Rate = MyRandom.Next(minRate, Me.MaxRate + 1)
                valueSet.Time = MyRandom.Next(minTime, Me.MaxTime + 1)
                valueSet.CreateQuestion()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To Me.ValueSets.Count - 1
                Dim exercise As New CompoundInterestExercise(Me.ValueSets(i))
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        Public Sub RefreshStructure()
            For Each exercise As CompoundInterestExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As CompoundInterestExercise In Items
                exercise.CalculateDimensions()
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' Each problem's text wraps to the width of its column.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim itemColumnWidth As Integer = If(numberOfItemColumns > 1, columnWidth - 8, columnWidth)
            For Each exercise As CompoundInterestExercise In Items
                exercise.ReCalculateDimensions(itemColumnWidth)
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
            Dim scrambledValueSets As New TCollection(Of CompoundInterestValueSet)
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
            For Each valueSet As CompoundInterestValueSet In Me.ValueSets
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
        ''' Every child element of ValueSets is one value set: its problem text and solution.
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
                ' ReadXml leaves its iterator on an attribute, so it gets one of its own.
                Dim valueSetIterator As XPathNodeIterator = childIterator.Current.Select(".")
                valueSetIterator.MoveNext()
                Dim valueSet As New CompoundInterestValueSet
                valueSet.ReadXml(valueSetIterator)
                Me.ValueSets.Add(valueSet)
            Loop
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            Dim exercise As CompoundInterestExercise = TryCast(item, CompoundInterestExercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim activity As CompoundInterest = CType(Me.MemberwiseClone, CompoundInterest)
            activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CompoundInterestValueSet))
            activity = CType(MyBase.Clone(activity), CompoundInterest)
            Return activity
        End Function

    End Class
End Namespace
