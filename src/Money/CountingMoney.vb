Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace Money
    ''' <summary>
    ''' Worksheet of coins and notes to count, drawn from the active units of the current currency
    ''' collection file (the Currency Collections folder); with no collection there is nothing to
    ''' count and no exercise is made.
    ''' </summary>
    Public Class CountingMoney
        Inherits ExerciseSet

        Private _valueSets As New TCollection(Of CountingMoneyValueSet)

        Public ReadOnly Property ValueSets() As TCollection(Of CountingMoneyValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' How many coins and notes each exercise shows.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
        Public Property MinUnits As Integer = 3

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
        Public Property MaxUnits As Integer = 6

        <Browsable(True), PropertyValueDisplayedAs("Descending", "Ascending", "Random")>
        Public Property UnitOrder As CountingMoneyUnitOrderEnumeration = CountingMoneyUnitOrderEnumeration.Descending

        <Browsable(True), PropertyValueDisplayedAs("Obverse", "Reverse", "Mixed")>
        Public Property UnitSide As CountingMoneyUnitSideEnumeration = CountingMoneyUnitSideEnumeration.Obverse

        <Browsable(True), PropertyValueDisplayedAs("Dollar", "Pound", "Euro Preceding", "Euro Trailing", "System Default")>
        Public Property CurrencyDisplay As CurrencyDisplayEnumeration = CurrencyDisplayEnumeration.Dollar

        <Browsable(True), PropertyValueDisplayedAs("None", "Dollar", "Euro", "Pound")>
        Public Property AnswerAsCents As AnswerAsCentsEnumeration = AnswerAsCentsEnumeration.None

        ''' <summary>
        ''' The size of the coins and notes in percent of their pictures.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 200)>
        Public Property MoneySize As Integer = 100

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property ShowUnitLines As Boolean

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            AppendRange(propGrid, initialProperty, "Coins and Notes", "MinUnits", "MaxUnits", "the number of coins and notes in an exercise. Valid values: 1 to 20")
            AppendRadio(propGrid, initialProperty, "Order", "UnitOrder", PropertyTagEnumeration.ExerciseSetGenerate, "Sets the order of the coins and notes by value.")
            AppendRadio(propGrid, initialProperty, "Side Shown", "UnitSide", PropertyTagEnumeration.ExerciseSetGenerate, "Sets which side of the coins and notes is shown.")
            AppendRadio(propGrid, initialProperty, "Currency Symbol", "CurrencyDisplay", PropertyTagEnumeration.ExerciseSetUpdate, "Sets how the currency of the answer is written.")
            AppendRadio(propGrid, initialProperty, "Answer in Cents", "AnswerAsCents", PropertyTagEnumeration.ExerciseSetUpdate, "Sets whether the answer is written in cents (or pence), and with which sign.")
            Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 5, "Money Size", Me, "MoneySize", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.Refresh
            currentProperty.Property.Comment = "Sets the size of the coins and notes in percent of their pictures. Valid values: 25 to 200"
            currentProperty = propGrid.AppendProperty(initialProperty, 2, "Show Unit Lines", Me, "ShowUnitLines", "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            currentProperty.Property.Value.Look = New PropertyCheckboxLook
            currentProperty.Property.Tag = PropertyTagEnumeration.Refresh
            currentProperty.Property.Comment = "Determines whether a line to write each value on is shown under every coin and note."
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

        Private Sub AppendRadio(propGrid As PropertyGrid, parent As PropertyEnumerator, label As String, name As String, tag As PropertyTagEnumeration, comment As String)
            Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(parent, 3, label, Me, name, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            currentProperty.Property.Value.Look = New PropertyRadioButtonLook
            currentProperty.Property.HeightMultiplier = currentProperty.Property.Value.GetDisplayedValues.Length
            currentProperty.Property.Tag = tag
            currentProperty.Property.Comment = comment
        End Sub

        Public Sub New()
            ElementName = "Money.CountingMoney"
            Name = "Counting Money"
            Instructions.Text = "Count the money."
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
        ''' Each exercise takes a number of units from the range (a minimum above its maximum
        ''' comes down to it), each a copy of a random active unit of the collection, ordered by
        ''' value as chosen and showing the chosen side.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim collection As TCollection(Of CurrencyUnit) = LoadCurrencyCollection()
            Dim activeUnits As List(Of CurrencyUnit) = collection.Where(Function(unit) unit.IsActive).ToList()
            Dim minUnits As Integer = CheckMinValue(Me.MinUnits, Me.MaxUnits)
            Me.ValueSets.Clear()
            If activeUnits.Count = 0 Then Exit Sub
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New CountingMoneyValueSet
                valueSet.CurrencyUnitCollection = collection
                Dim units As New List(Of CurrencyUnit)
                For count As Integer = 1 To MyRandom.Next(minUnits, Me.MaxUnits + 1)
                    Dim unit As CurrencyUnit = DirectCast(activeUnits(MyRandom.Next(activeUnits.Count)).Clone(), CurrencyUnit)
                    unit.DisplaySide = If(UnitSide = CountingMoneyUnitSideEnumeration.Mixed, MyRandom.Next(2), CInt(UnitSide))
                    units.Add(unit)
                Next
                If UnitOrder <> CountingMoneyUnitOrderEnumeration.Random Then
                    units.Sort(New CompareUnitByValue(UnitOrder = CountingMoneyUnitOrderEnumeration.Ascending))
                End If
                For Each unit As CurrencyUnit In units
                    valueSet.CurrencyUnits.Add(unit)
                Next
                Me.ValueSets.Add(valueSet)
            Next
            SetSolutions()
        End Sub

        ''' <summary>
        ''' The units of the current currency collection file, written as a CurrencyUnits element
        ''' (the root or one of its children); none when there is no such file.
        ''' </summary>
        Private Shared Function LoadCurrencyCollection() As TCollection(Of CurrencyUnit)
            Dim collection As New TCollection(Of CurrencyUnit)
            Dim filePath As String = FileUtilities.AcquireCurrencyCollectionFilePath()
            If filePath = String.Empty Then Return collection
            Dim iterator As XPathNodeIterator = New XPathDocument(filePath).CreateNavigator().SelectChildren(XPathNodeType.Element)
            If iterator.MoveNext() Then collection.ReadXml(iterator, "CurrencyUnits", "Money.CurrencyUnit")
            Return collection
        End Function

        ''' <summary>
        ''' The answers take the chosen currency symbol or cents.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueSet As CountingMoneyValueSet In Me.ValueSets
                valueSet.CurrencyDisplay = Me.CurrencyDisplay
                valueSet.AnswerAsCents = Me.AnswerAsCents
                valueSet.CalculateSolution()
            Next
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To Me.ValueSets.Count - 1
                Dim exercise As New CountingMoneyExercise(Me.ValueSets(i))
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
            For Each exercise As CountingMoneyExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, MoneySize, ShowUnitLines)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As CountingMoneyExercise In Items
                exercise.CalculateDimensions()
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
                exercise.SetUnitLineVisibility(ShowUnitLines)
            Next
        End Sub

        ''' <summary>
        ''' The coins and notes wrap into rows in the width the answer leaves them.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim itemColumnWidth As Integer = If(numberOfItemColumns > 1, columnWidth - 8, columnWidth)
            For Each exercise As CountingMoneyExercise In Items
                exercise.ReCalculateDimensions(itemColumnWidth - exercise.ExerciseNumberingAreaWidth - exercise.SolutionWidth - 4)
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
            Dim scrambledValueSets As New TCollection(Of CountingMoneyValueSet)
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
            For Each valueSet As CountingMoneyValueSet In Me.ValueSets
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
        ''' Every child element of ValueSets is one value set: its answer and its units.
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
                Dim valueSet As New CountingMoneyValueSet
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
            Dim exercise As CountingMoneyExercise = TryCast(item, CountingMoneyExercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim activity As CountingMoney = CType(Me.MemberwiseClone, CountingMoney)
            activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CountingMoneyValueSet))
            activity = CType(MyBase.Clone(activity), CountingMoney)
            Return activity
        End Function

    End Class
End Namespace
