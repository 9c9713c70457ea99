Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Geometry
Imports ZallaLor.MathResourceStudio6.Money

''' <summary>
''' The rules the time, measurement, money and geometry activities rest on: the values their
''' GenerateNewData keeps to and the answers their value sets work out.
''' </summary>
Public Class TimeMeasureGeometryRuleTests

    ''' <summary>The activities read the settings and the random source of the running program.</summary>
    Public Sub New()
        ' xUnit makes a new instance for each test, so a workspace is started before every test in
        ' this class.
        NumberFactsRuleTests.StartWorkspace()
    End Sub

    <Fact>
    Public Sub TellingTimeKeepsToTheIncrementAndTheClockAndCountsForcedDuplicates()
        ' With 15-minute steps on a 12-hour clock there are 12 × 4 = 48 different times, so 30
        ' exercises need no repeats and DuplicateCount is 0.
        Dim activity As New TellingTime With {.Increments = TellingTimeIncrementEnumeration.Minutes15, .ClockType = TimeClockEnumeration.Hour12, .NumberOfExercises = 30}
        activity.GenerateNewData()
        Assert.Equal(30, activity.ValueSets.Count)
        Assert.All(activity.ValueSets.Cast(Of TellingTimeValueSet)(), Sub(v)
                                                                           Assert.InRange(v.Hour, 1, 12)
                                                                           Assert.Equal(0, v.Minutes Mod 15)
                                                                       End Sub)
        Assert.Equal(0, activity.DuplicateCount)

        ' A 12 hour clock on the hour has only 12 different times.
        activity.Increments = TellingTimeIncrementEnumeration.Minutes60
        activity.NumberOfExercises = 14
        activity.GenerateNewData()
        Assert.Equal(14, activity.ValueSets.Count)
        ' With 14 exercises and only 12 different times, 2 exercises must repeat. DuplicateCount
        ' then reports 2, and ShowDuplicates is set.
        Assert.Equal(2, activity.DuplicateCount)
        Assert.True(activity.ShowDuplicates)
    End Sub

    <Theory>
    <InlineData("Seconds to Minutes", 135, TimeConversionRemaindersEnumeration.Remainders, "135 sec", "2 R 15", "min")>
    <InlineData("Seconds to Minutes", 135, TimeConversionRemaindersEnumeration.DecimalRemainders, "135 sec", "2.25", "min")>
    <InlineData("Minutes to Seconds", 3, TimeConversionRemaindersEnumeration.Remainders, "3 min", "180", "sec")>
    <InlineData("Weeks to Years", 104, TimeConversionRemaindersEnumeration.Remainders, "104 wk", "2", "yr")>
    <InlineData("Hours to Days", 50, TimeConversionRemaindersEnumeration.Remainders, "50 hr", "2 R 2", "d")>
    Public Sub TimeConversionAnswers(pair As String, value As Integer, remainders As TimeConversionRemaindersEnumeration, question As String, solution As String, unit As String)
        Dim valueSet As New TimeConversionValueSet With {.UnitPairName = pair, .OriginalValue = value, .RemainderOptions = remainders}
        ' CalculateSolution fills in the question, the answer and the abbreviation of the
        ' converted unit from only the pair name, the value and the remainder option.
        valueSet.CalculateSolution()
        Assert.Equal(question, valueSet.FormattedQuestion)
        Assert.Equal(solution, valueSet.FormattedSolution)
        Assert.Equal(unit, valueSet.ConvertedAbbreviation)
    End Sub

    <Fact>
    Public Sub TimeConversionsWithoutRemaindersGiveWholeAnswersAndFallBackToDefaultPairs()
        Dim activity As New TimeConversions With {.RemainderOptions = TimeConversionRemaindersEnumeration.NoRemainders, .NumberOfExercises = 15}
        activity.TimeConversionUnits.Add(New TimeConversionUnit With {.Name = "Seconds to Minutes"})
        activity.GenerateNewData()
        ' With NoRemainders and Seconds to Minutes, every drawn value must be a multiple of 60, so
        ' each answer is a whole number of minutes.
        Assert.All(activity.ValueSets.Cast(Of TimeConversionValueSet)(), Sub(v) Assert.Equal(0D, v.OriginalValue Mod 60))

        ' With no pair chosen, the two default pairs are used.
        activity.TimeConversionUnits.Clear()
        ' Once the unit list is emptied, generation still makes all 15 exercises, and each one
        ' uses one of the two pairs listed below.
        activity.GenerateNewData()
        Assert.Equal(15, activity.ValueSets.Count)
        Assert.All(activity.ValueSets.Cast(Of TimeConversionValueSet)(), Sub(v) Assert.Contains(v.UnitPairName, {"Minutes to Seconds", "Hours to Minutes"}))
    End Sub

    <Theory>
    <InlineData("in", "ft", 30, USMeasureRemaindersEnumeration.Remainders, "2 R 6")>
    <InlineData("in", "ft", 30, USMeasureRemaindersEnumeration.DecimalRemainders, "2.5")>
    <InlineData("ft", "in", 3, USMeasureRemaindersEnumeration.Remainders, "36")>
    <InlineData("qt", "gal", 3, USMeasureRemaindersEnumeration.DecimalRemainders, "0.75")>
    <InlineData("tbsp", "tsp", 2, USMeasureRemaindersEnumeration.Remainders, "6")>
    <InlineData("pk", "bu", 8, USMeasureRemaindersEnumeration.Remainders, "2")>
    Public Sub USMeasureAnswers(fromUnit As String, toUnit As String, value As Integer, remainders As USMeasureRemaindersEnumeration, solution As String)
        Dim valueSet As New USMeasureValueSet With {.RemainderOptions = remainders}
        valueSet.OriginalUnit.Abbreviation = fromUnit
        valueSet.OriginalUnit.Value = value
        valueSet.ConvertedUnit.Abbreviation = toUnit
        ' Only the unit abbreviations and the value are set, so CalculateSolution has to derive
        ' the conversion factor from the two abbreviations alone.
        valueSet.CalculateSolution()
        Assert.Equal(value & " " & fromUnit, valueSet.FormattedQuestion)
        Assert.Equal(solution, valueSet.FormattedSolution)
    End Sub

    ''' <summary>
    ''' With one unit chosen each pair converts it to itself, so there is nothing to round and the
    ''' values without remainders stay as drawn.
    ''' </summary>
    <Fact>
    Public Sub USMeasureWithOneUnitAndNoRemaindersKeepsItsValues()
        Dim activity As New USMeasure With {.RemainderOptions = USMeasureRemaindersEnumeration.NoRemainders, .NumberOfExercises = 10}
        ' In the Linear category, only the foot unit is left checked.
        For Each unit As MeasuresUnit In activity.Measures.Cast(Of MeasuresCategory)().First(Function(c) c.Name = "Linear").Units
            unit.Checked = unit.Abbreviation = "ft"
        Next
        activity.GenerateNewData()
        ' Every drawn value must stay between 10 and 99.
        Assert.All(activity.ValueSets.Cast(Of USMeasureValueSet)(), Sub(v) Assert.InRange(v.OriginalUnit.Value, 10D, 99D))
    End Sub

    <Fact>
    Public Sub MetricConversionGoesEitherWayRoundedToHundredths()
        Dim valueSet As New MetricConversion.MetricConversionValueSet With {.ValueConvert = 5, .UnitMetric = "kilometers", .UnitUS = "miles"}
        ' By default the metric unit is converted: 5 km × 0.6214 gives 3.11 miles. With
        ' ConversionDirection 1 the US unit is asked instead, so 2 × 453.59 g gives 907.18 grams.
        valueSet.CalculateSolution()
        Assert.Equal("5 kilometers", valueSet.FormattedQuestion)
        Assert.Equal("3.11", valueSet.FormattedSolution)

        valueSet = New MetricConversion.MetricConversionValueSet With {.ValueConvert = 2, .UnitMetric = "grams", .UnitUS = "pounds", .ConversionDirection = 1}
        valueSet.CalculateSolution()
        Assert.Equal("2 pounds", valueSet.FormattedQuestion)
        Assert.Equal("907.18", valueSet.FormattedSolution)
    End Sub

    ''' <summary>
    ''' Undo keeps a copy of the set, so units chosen on one must stay off the other.
    ''' </summary>
    <Fact>
    Public Sub MetricMeasureCopyKeepsItsOwnUnitChoices()
        Dim original As New MetricMeasure
        Dim copy As MetricMeasure = CType(original.Clone(), MetricMeasure)
        Dim wasChecked As Boolean = original.Measures(0).Units(0).Checked
        ' Flipping a unit's Checked value on the copy must leave the original unchanged, which
        ' shows the clone does not share its unit objects.
        copy.Measures(0).Units(0).Checked = Not wasChecked
        Assert.Equal(wasChecked, original.Measures(0).Units(0).Checked)
    End Sub

    <Fact>
    Public Sub MoneyInWordsSaysTheAmountWithTheChosenConjunctions()
        Dim valueSet As New MoneyInWordsValueSet With {.Number = 1234.05D, .Currency = MoneyInWordsCurrencyEnumeration.Dollar, .ConjunctionDecimals = True}
        ' ConjunctionDecimals puts "and" between the dollars and the cents. The default task
        ' expects words, so SolutionIsNumber is False, while WordsToStandard makes it True.
        valueSet.CalculateSolution()
        Assert.Equal("$1,234.05", valueSet.Standard)
        Assert.Equal("one thousand two hundred thirty-four dollars and five cents", valueSet.Words)
        Assert.False(valueSet.SolutionIsNumber)

        valueSet = New MoneyInWordsValueSet With {.Number = 105D, .Currency = MoneyInWordsCurrencyEnumeration.Pound, .ConjunctionHundreds = True, .Task = MoneyInWordsTaskEnumeration.WordsToStandard}
        ' ConjunctionHundreds puts "and" after "hundred" in 105.
        valueSet.CalculateSolution()
        Assert.Equal("one hundred and five pounds", valueSet.Words)
        Assert.True(valueSet.SolutionIsNumber)

        valueSet = New MoneyInWordsValueSet With {.Number = 0.01D}
        ' 0.01 with the default options gives the singular "one cent" and no whole-currency part.
        valueSet.CalculateSolution()
        Assert.Equal("one cent", valueSet.Words)
    End Sub

    <Fact>
    Public Sub MetricMeasureConvertsTonnesToCentigrams()
        Dim valueSet As New MetricMeasureValueSet
        ' The levels of tonnes (9) and centigrams (1) are 8 apart. The expected 200000000 is 2 ×
        ' 10^8.
        valueSet.OriginalUnit = New MetricMeasuresUnit With {.Abbreviation = "t", .Level = 9, .Value = 2D}
        valueSet.ConvertedUnit = New MetricMeasuresUnit With {.Abbreviation = "cg", .Level = 1}
        valueSet.CalculateSolution()
        Assert.Equal(200000000D, valueSet.ConvertedUnit.Value)
    End Sub

    <Fact>
    Public Sub CubesAnswersCountEveryCubeWithinTheSizeRanges()
        Dim activity As New Cubes With {.TaskDifficulty = CubesTaskDifficultyEnumeration.Level3, .NumberOfExercises = 10}
        activity.GenerateNewData()
        Assert.Equal(10, activity.ValueSets.Count)
        For Each valueSet As CubesValueSet In activity.ValueSets
            ' Each layer holds width × depth cubes minus the cubes of its cut-out. The sum over
            ' all layers must equal Solution and lie between 1 and the product of the three upper
            ' size limits.
            Dim count As Integer = valueSet.StackDesign.Layers.Cast(Of CubeLayerDesign)().Sum(Function(l) l.WidthInCubes * l.DepthInCubes - l.CutOutWidthInCubes * l.CutOutDepthInCubes)
            Assert.Equal(CStr(count), valueSet.Solution)
            Assert.InRange(count, 1, activity.WidthRangeHigh * activity.DepthRangeHigh * activity.HeightRangeHigh)
        Next
    End Sub

    <Fact>
    Public Sub ParallelogramAndTrapezoidPerimeterAndArea()
        ' Both shapes take their sizes from this one value set through SetValues.
        Dim valueSet As New PerimeterAreaValueSet With {.ShapeWidth = 120, .ShapeHeight = 80, .ValuesAdjustment = 0.1D, .FractionalValues = PerimeterAreaFractionalEnumeration.None}
        ' Base 8, height 8, leaning 4: the side is the square root of 80.
        Dim parallelogram As New ShapeParallelogram
        parallelogram.SetValues(valueSet)
        Assert.Equal("33.88", parallelogram.AcquirePerimeter().CardinalNumber.Text)
        ' The parallelogram's area is base × height, 8 × 8 = 64.
        Assert.Equal("64", parallelogram.AcquireArea().CardinalNumber.Text)

        ' Base 12, top 6, height 8: each leg rises 8 over 3, 8.54.
        Dim trapezoid As New ShapeTrapezoid
        trapezoid.SetValues(valueSet)
        Assert.Equal("35.08", trapezoid.AcquirePerimeter().CardinalNumber.Text)
        ' The trapezoid's area is half the sum of its parallel sides times the height, (12 + 6) ÷
        ' 2 × 8 = 72.
        Assert.Equal("72", trapezoid.AcquireArea().CardinalNumber.Text)
    End Sub

    <Fact>
    Public Sub PolygonsUseEveryActiveShapeOnceBeforeRepeatingAndKeepTheirExercisesWithNoShapeChosen()
        Dim activity As New Polygons With {.NumberOfExercises = 20}
        activity.GenerateNewData()
        Dim names As String() = activity.ValueSets.Cast(Of PolygonsValueSet)().Select(Function(v) v.Name).ToArray()
        Dim active As Integer = activity.PolygonItems.Cast(Of PolygonItem)().Count(Function(p) p.Active)
        ' The first exercises, as many as there are active shapes, must all have different names.
        ' Every later exercise counts as a duplicate, so with 20 exercises DuplicateCount is 20
        ' minus the number of active shapes.
        Assert.Equal(active, names.Take(active).Distinct().Count())
        Assert.Equal(20 - active, activity.DuplicateCount)

        For Each item As PolygonItem In activity.PolygonItems
            item.Active = False
        Next
        activity.GenerateNewData()
        ' With every shape made inactive, GenerateNewData must keep the earlier exercises, with
        ' the same names in the same order.
        Assert.Equal(names, activity.ValueSets.Cast(Of PolygonsValueSet)().Select(Function(v) v.Name).ToArray())
    End Sub

End Class
