Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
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
        Inherits ValueSetExerciseSet(Of CountingMoneyValueSet, CountingMoneyExercise)

        ''' <summary>
        ''' How many coins and notes each exercise shows.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
        Public Property MinUnits As Integer = 3

        ''' <summary>
        ''' The upper end of the unit count. GenerateNewData brings a MinUnits above it down to it.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
        Public Property MaxUnits As Integer = 6

        ''' <summary>
        ''' Random keeps the units in the order they were drawn; the other two choices sort them by
        ''' value.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Descending", "Ascending", "Random")>
        Public Property UnitOrder As CountingMoneyUnitOrderEnumeration = CountingMoneyUnitOrderEnumeration.Descending

        ''' <summary>
        ''' Mixed picks a side for each unit at random.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Obverse", "Reverse", "Mixed")>
        Public Property UnitSide As CountingMoneyUnitSideEnumeration = CountingMoneyUnitSideEnumeration.Obverse

        ''' <summary>
        ''' Only the answers use this: ApplyOptions copies it into each value set.
        ''' </summary>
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
            ' MinUnits and MaxUnits share one range entry.
            AppendRange(propGrid, initialProperty, "Coins and Notes", "MinUnits", "MaxUnits", "the number of coins and notes in an exercise. Valid values: 1 to 20")
            ' Order and side are tagged ExerciseSetGenerate, while the currency symbol and cents
            ' below are tagged ExerciseSetUpdate. Only those last two are copied into the value
            ' sets by ApplyOptions before the answers are recalculated.
            AppendRadio(propGrid, initialProperty, "Order", "UnitOrder", PropertyTagEnumeration.ExerciseSetGenerate, "Sets the order of the coins and notes by value.")
            AppendRadio(propGrid, initialProperty, "Side Shown", "UnitSide", PropertyTagEnumeration.ExerciseSetGenerate, "Sets which side of the coins and notes is shown.")
            AppendRadio(propGrid, initialProperty, "Currency Symbol", "CurrencyDisplay", PropertyTagEnumeration.ExerciseSetUpdate, "Sets how the currency of the answer is written.")
            AppendRadio(propGrid, initialProperty, "Answer in Cents", "AnswerAsCents", PropertyTagEnumeration.ExerciseSetUpdate, "Sets whether the answer is written in cents (or pence), and with which sign.")
            ' Size and unit lines are tagged Refresh. They reach the exercises through
            ' RefreshExerciseFormat and MeasureExercise, not through the value sets.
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

        ''' <summary>
        ''' Shared setup for the four radio-button options, with one row per displayed label through
        ''' HeightMultiplier. UnitOrder thus takes three rows and CurrencyDisplay five.
        ''' </summary>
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

        ''' <summary>
        ''' Each exercise takes a number of units from the range (a minimum above its maximum
        ''' comes down to it), each a copy of a random active unit of the collection, ordered by
        ''' value as chosen and showing the chosen side.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' The file is read anew on every generation, so changes to the collection show up the
            ' next time data is drawn.
            Dim collection As TCollection(Of CurrencyUnit) = LoadCurrencyCollection()
            ' Only active units can be drawn, yet each value set is given the full collection,
            ' inactive units included.
            Dim activeUnits As List(Of CurrencyUnit) = collection.Where(Function(unit) unit.IsActive).ToList()
            Dim minUnits As Integer = CheckMinValue(Me.MinUnits, Me.MaxUnits)
            Me.ValueSets.Clear()
            ' The clear comes first, so no collection or no active unit leaves the worksheet
            ' without exercises rather than with old ones.
            If activeUnits.Count = 0 Then Exit Sub
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New CountingMoneyValueSet
                ' Every value set of one generation refers to the same collection object.
                valueSet.CurrencyUnitCollection = collection
                Dim units As New List(Of CurrencyUnit)
                ' The unit count is drawn once per exercise. MaxUnits + 1 lets MaxUnits itself
                ' come up when Next excludes its bound, as Random.Next does, so 3 and 6 give 3 to
                ' 6 units.
                For count As Integer = 1 To MyRandom.Next(minUnits, Me.MaxUnits + 1)
                    ' Units are drawn with repetition. Each pick is cloned, so the side set below
                    ' goes on the copy Clone returns, not on the unit held in activeUnits.
                    Dim unit As CurrencyUnit = DirectCast(activeUnits(MyRandom.Next(activeUnits.Count)).Clone(), CurrencyUnit)
                    ' Mixed takes MyRandom.Next(2) for each unit; otherwise every unit gets
                    ' UnitSide's integer value.
                    unit.DisplaySide = If(UnitSide = CountingMoneyUnitSideEnumeration.Mixed, MyRandom.Next(2), CInt(UnitSide))
                    units.Add(unit)
                Next
                If UnitOrder <> CountingMoneyUnitOrderEnumeration.Random Then
                    ' The flag is True only for Ascending, so Descending sorts with False.
                    units.Sort(New CompareUnitByValue(UnitOrder = CountingMoneyUnitOrderEnumeration.Ascending))
                End If
                ' The sorted local list is copied into the value set's own collection.
                For Each unit As CurrencyUnit In units
                    valueSet.CurrencyUnits.Add(unit)
                Next
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' The units of the current currency collection file, written as a CurrencyUnits element
        ''' (the root or one of its children); none when there is no such file.
        ''' </summary>
        Private Shared Function LoadCurrencyCollection() As TCollection(Of CurrencyUnit)
            Dim collection As New TCollection(Of CurrencyUnit)
            Dim filePath As String = FileUtilities.AcquireCurrencyCollectionFilePath()
            ' An empty path means there is no collection file. The empty collection returned here
            ' makes GenerateNewData stop with no exercises.
            If filePath = String.Empty Then Return collection
            ' SelectChildren on the document navigator yields the root element. collection.ReadXml
            ' is given that element together with the element name and type name to look for.
            Dim iterator As XPathNodeIterator = New XPathDocument(filePath).CreateNavigator().SelectChildren(XPathNodeType.Element)
            If iterator.MoveNext() Then collection.ReadXml(iterator, "CurrencyUnits", "Money.CurrencyUnit")
            Return collection
        End Function

        ''' <summary>
        ''' The answers take the chosen currency symbol or cents when the set is generated or
        ''' updated; an opened set keeps the answers it saved.
        ''' </summary>
        Protected Overrides Sub ApplyOptions(ByVal drawAgain As Boolean)
            If Not drawAgain Then Exit Sub
            For Each valueSet As CountingMoneyValueSet In Me.ValueSets
                valueSet.CurrencyDisplay = Me.CurrencyDisplay
                valueSet.AnswerAsCents = Me.AnswerAsCents
                ' Recalculated only after both settings are copied, since the answer text depends
                ' on both.
                valueSet.CalculateSolution()
            Next
        End Sub

        Protected Overrides Function CreateExercise(ByVal valueSet As CountingMoneyValueSet) As CountingMoneyExercise
            Return New CountingMoneyExercise(valueSet)
        End Function

        Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As CountingMoneyExercise)
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, MoneySize, ShowUnitLines)
        End Sub

        Protected Overrides Sub MeasureExercise(ByVal exercise As CountingMoneyExercise)
            MyBase.MeasureExercise(exercise)
            ' Set after the base measurement, so each measured exercise follows the current
            ' ShowUnitLines.
            exercise.SetUnitLineVisibility(ShowUnitLines)
        End Sub

        ''' <summary>
        ''' The coins and notes wrap into rows in the width the answer leaves them.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            ' With more than one item column, 8 is kept back as a gap. Example: a column of 300 in
            ' two item columns leaves 292; with a numbering area of 30 and a solution of 80, 292 −
            ' 30 − 80 − 4 = 178 is left for the coins and notes.
            Dim itemColumnWidth As Integer = If(numberOfItemColumns > 1, columnWidth - 8, columnWidth)
            For Each exercise As CountingMoneyExercise In Items
                exercise.ReCalculateDimensions(itemColumnWidth - exercise.ExerciseNumberingAreaWidth - exercise.SolutionWidth - 4)
                ' Answer lines are set again for each exercise after its new dimensions.
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

    End Class
End Namespace
