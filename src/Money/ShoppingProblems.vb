Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

Namespace Money
    ''' <summary>
    ''' Worksheet of shopping word problems about the items of a price list shown above them:
    ''' totals, change, sales tax and discounts (the value set's templates 1000 to 1013).
    ''' </summary>
    Public Class ShoppingProblems
        Inherits ValueSetExerciseSet(Of ShoppingProblemsValueSet, ShoppingProblemsExercise)

        ''' <summary>
        ''' The school-store price list the problems shop from.
        ''' </summary>
        Private Shared ReadOnly PriceList As (Item As String, Price As Decimal)() = {
            ("pencil", 0.25D), ("eraser", 0.5D), ("notebook", 1.75D), ("ruler", 1.2D), ("pen", 0.95D),
            ("glue stick", 1.1D), ("box of crayons", 2.49D), ("folder", 0.8D)}

        Private m_priceList As ShoppingPricelist

        ''' <summary>
        ''' How many different items each problem buys.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
        Public Property MinItems As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
        Public Property MaxItems As Integer = 3

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            AppendRange(propGrid, initialProperty, "Items Bought", "MinItems", "MaxItems", "the number of different items in a problem. Valid values: 1 to 4")
            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ElementName = "Money.ShoppingProblems"
            Name = "Shopping Problems"
            Instructions.Text = "Solve each problem."
            HasAnswerBank = True
            NumberOfExercises = 5
        End Sub

        ''' <summary>
        ''' Each problem takes a random template, a buyer from the word-problem names, different
        ''' items from the price list (as many as the range allows, at most the whole list), a
        ''' sales tax of 5 to 9 percent and a discount of 10, 15, 20, 25 or 50 percent.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim minItems As Integer = CheckMinValue(Me.MinItems, Me.MaxItems)
            Dim names As TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(WordProblems.ProblemUtilities.GetDefaultNames(), "mixed")
            Dim discounts As Decimal() = {10D, 15D, 20D, 25D, 50D}
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New ShoppingProblemsValueSet
                valueSet.ProblemIndex = MyRandom.Next(1000, 1014)
                Dim buyer As WordProblems.ProblemName = DirectCast(names(MyRandom.Next(names.Count)).Clone(), WordProblems.ProblemName)
                buyer.SetPronouns()
                valueSet.ProblemName = buyer
                valueSet.SalesTaxRate = MyRandom.Next(5, 10)
                valueSet.DiscountRate = discounts(MyRandom.Next(discounts.Length))
                Dim items As New TCollection(Of ShoppingItem)
                Dim count As Integer = Math.Min(PriceList.Length, MyRandom.Next(minItems, Me.MaxItems + 1))
                For Each index As Integer In GetScrambledIntegers(PriceList.Length).Take(count)
                    items.Add(New ShoppingItem With {.Singular = PriceList(index).Item, .UnitPrice = PriceList(index).Price})
                Next
                valueSet.AddItems(items)
                valueSet.ItemQuantity = items.Count
                valueSet.CalculateSolution()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' The price list comes first, then one exercise per value set.
        ''' </summary>
        Protected Overrides Sub AddLeadingItems()
            Dim shoppingItems As New TCollection(Of ShoppingItem)
            For Each entry In PriceList
                shoppingItems.Add(New ShoppingItem With {.Singular = entry.Item, .UnitPrice = entry.Price})
            Next
            m_priceList = New ShoppingPricelist(shoppingItems)
            Me.Items.Add(m_priceList)
        End Sub

        Protected Overrides Function CreateExercise(ByVal valueSet As ShoppingProblemsValueSet) As ShoppingProblemsExercise
            Return New ShoppingProblemsExercise(valueSet)
        End Function

        Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As ShoppingProblemsExercise)
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
        End Sub

        ''' <summary>
        ''' The price list is made wider than any column, so that it stands on a row of its own
        ''' until AdjustQuestionsToFitColumnWidth gives it the column's width.
        ''' </summary>
        Public Overrides Sub RefreshStructure()
            m_priceList.Width = Integer.MaxValue \ 2
            MyBase.RefreshStructure()
        End Sub

        ''' <summary>
        ''' The price list takes the column's width. The answers stand left of the problems, on
        ''' lines as wide as the widest answer (never narrower than "99"), and each problem's text
        ''' wraps to the width left beside them.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim itemColumnWidth As Integer = If(numberOfItemColumns > 1, columnWidth - 8, columnWidth)
            m_priceList.Width = itemColumnWidth
            m_priceList.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, itemColumnWidth)
            m_priceList.CalculateDimensions()
            Dim exercises As List(Of ShoppingProblemsExercise) = Items.OfType(Of ShoppingProblemsExercise)().ToList()
            Dim answerLineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
            For Each exercise As ShoppingProblemsExercise In exercises
                answerLineWidth = Math.Max(answerLineWidth, exercise.AcquireAnswerLabelWidth())
            Next
            For Each exercise As ShoppingProblemsExercise In exercises
                exercise.AnswerLineWidth = answerLineWidth
                exercise.ReCalculateDimensions(itemColumnWidth - answerLineWidth - 4)
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

    End Class
End Namespace
