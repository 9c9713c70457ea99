Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' The exercise families taken from the end of issue 13's list, as a user takes them: chosen from
''' the Activities menu, written as a saved document holds them and read back.
''' </summary>
Public Class ExerciseFamiliesEndTests

    <Theory>
    <InlineData("Rectangular Coordinates", "Coordinates.RectangularCoordinates")>
    <InlineData("Single Rectangular Coordinates", "Coordinates.SingleRectangularCoordinates")>
    <InlineData("Volume", "Geometry.Volume")>
    <InlineData("Simple Interest", "ConsumerMath.SimpleInterest")>
    <InlineData("Compound Interest", "ConsumerMath.CompoundInterest")>
    <InlineData("Measuring Rectangles", "Geometry.MeasuringRectangles")>
    <InlineData("Pythagorean Theorem", "Geometry.Pythagorean.PythagoreanTheorem")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)
            Dim saved As String = ExerciseFamiliesTests.Written(added)

            Dim opened As ExerciseSet = ExerciseFamiliesTests.ReadBack(added, saved)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(saved, ExerciseFamiliesTests.Written(opened))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each exercise has the asked number of different points, inside the axes: from -max to max
    ''' on four quadrants, from 0 to max on a single one.
    ''' </summary>
    <Theory>
    <InlineData("Rectangular Coordinates", -7)>
    <InlineData("Single Rectangular Coordinates", 0)>
    Public Sub PointsAreDifferentAndInsideTheAxes(listName As String, low As Integer)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim document As New XmlDocument()
            document.LoadXml(ExerciseFamiliesTests.Written(added))
            Dim valueSets As XmlNodeList = document.SelectNodes("//*[local-name()='valueSet']")
            Assert.Equal(added.Items.Count, valueSets.Count)
            For Each valueSet As XmlNode In valueSets
                Dim points = valueSet.SelectNodes(".//*[local-name()='coordinate']").Cast(Of XmlNode)().
                    Select(Function(e) (CInt(e.Attributes("coordinateX").Value), CInt(e.Attributes("coordinateY").Value))).ToList()
                Assert.Equal(6, points.Count)
                Assert.Equal(points.Count, points.Distinct().Count())
                Assert.All(points, Sub(p) Assert.InRange(p.Item1, low, 7))
                Assert.All(points, Sub(p) Assert.InRange(p.Item2, low, 7))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Every triangle is a right triangle with whole sides, none longer than the maximum; with a
    ''' maximum below 5 the 3-4-5 triangle stands in.
    ''' </summary>
    <Theory>
    <InlineData(13, 13)>
    <InlineData(30, 30)>
    <InlineData(4, 5)>
    Public Sub PythagoreanSidesAreWholeAndWithinTheMaximum(maximumSide As Integer, longest As Integer)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As Geometry.Pythagorean.PythagoreanTheorem = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Pythagorean Theorem"), Geometry.Pythagorean.PythagoreanTheorem)
            added.MaximumSide = maximumSide
            added.NumberOfExercises = 20
            added.ExerciseSetGenerate()
            Assert.Equal(20, added.Items.Count)
            For Each valueSet As Geometry.Pythagorean.PythagoreanTheoremValueSet In added.ValueSets
                Assert.Equal(Math.Round(valueSet.Hypotenuse), valueSet.Hypotenuse)
                Assert.InRange(valueSet.Hypotenuse, 5D, CDec(longest))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sides are whole quarter inches within their range (a minimum above the maximum comes down
    ''' to it), drawn at that size, with the perimeter and area the key gives.
    ''' </summary>
    <Theory>
    <InlineData(100, 300, 50, 60)>
    <InlineData(400, 200, 80, 80)>
    Public Sub RectanglesAreQuarterInchesWithinTheirRange(minWidth As Integer, maxWidth As Integer, minHeight As Integer, maxHeight As Integer)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As Geometry.MeasuringRectangles = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Measuring Rectangles"), Geometry.MeasuringRectangles)
            added.MinWidth = minWidth
            added.MaxWidth = maxWidth
            added.MinHeight = minHeight
            added.MaxHeight = maxHeight
            added.NumberOfExercises = 20
            added.ExerciseSetGenerate()
            For Each valueSet As Geometry.MeasuringRectanglesValueSet In added.ValueSets
                Assert.Equal(0, valueSet.Width Mod 25)
                Assert.InRange(valueSet.Width, Math.Min(minWidth, maxWidth), maxWidth)
                Assert.InRange(valueSet.Height, Math.Min(minHeight, maxHeight), maxHeight + 24)
                Assert.Equal(valueSet.BaseWidth * 100, CDec(valueSet.Width))
                Dim width As New Fractions.Fraction(valueSet.BaseWidth)
                width.Normalize(True)
                Assert.Equal(width.ToString(), valueSet.SolutionWidth.ToString())
                Assert.Equal(2 * (valueSet.BaseWidth + valueSet.BaseHeight), Fraction(valueSet.SolutionPerimeter))
                Assert.Equal(valueSet.BaseWidth * valueSet.BaseHeight, Fraction(valueSet.SolutionArea))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    Private Shared Function Fraction(value As Fractions.Fraction) As Decimal
        Return value.CardinalNumber + If(value.Denominator = 0, 0D, CDec(value.Numerator) / value.Denominator)
    End Function

    ''' <summary>
    ''' Each simple-interest problem's answer is the value its template leaves out, worked out as
    ''' principal times rate times time; every unknown comes up in turn.
    ''' </summary>
    <Fact>
    Public Sub SimpleInterestAnswersTheValueItsProblemLeavesOut()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ConsumerMath.SimpleInterest = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Simple Interest"), ConsumerMath.SimpleInterest)
            Assert.Equal({0, 1, 2, 3, 4}, added.ValueSets.Select(Function(v) v.SolveFor).ToArray())
            For Each valueSet As ConsumerMath.SimpleInterestValueSet In added.ValueSets
                Assert.Equal(valueSet.Principal * valueSet.Rate / 100 * valueSet.Time, valueSet.Interest)
                Assert.Equal(valueSet.Principal + valueSet.Interest, valueSet.Balance)
                Assert.DoesNotContain("<", valueSet.ProblemText)
                Assert.DoesNotContain(valueSet.Solution, valueSet.ProblemText)
            Next
            Assert.Equal(FormatCurrency(added.ValueSets(0).Interest, 2), added.ValueSets(0).Solution)
            Assert.Equal(added.ValueSets(3).Rate & "%", added.ValueSets(3).Solution)
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
