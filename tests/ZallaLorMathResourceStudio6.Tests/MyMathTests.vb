Imports System.Globalization
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports MathUtilities = ZallaLor.MathResourceStudio6.MyMath.Utilities

Public Class MyMathTests

    ''' <summary>
    ''' Twelve is not prime, so its solution lists its prime factors in ascending order, joined by
    ''' ×, followed by "(No)". Thirteen is prime, so its only factor is itself and it is followed by
    ''' "(Yes)".
    ''' </summary>
    <Fact>
    Public Sub PrimeNumberSolutionListsThePrimeFactors()
        ' The body runs through ComponentsTests.WithCulture with en-US, so the expected strings do
        ' not depend on the culture of the machine running the tests.
        ComponentsTests.WithCulture("en-US",
            Sub()
                Dim valueSet As New PrimeNumbersValueSet With {.NumericValue = 12}
                valueSet.CalculateSolution()
                Assert.Equal("2×2×3 (No)", valueSet.Solution)
                valueSet.NumericValue = 13
                valueSet.CalculateSolution()
                Assert.Equal("13 (Yes)", valueSet.Solution)
            End Sub)
    End Sub

    <Fact>
    Public Sub AdvancedAdditionDrawsEachAddendInItsRangeAndAddsThem()
        ComponentsTests.WithCulture("en-US",
            Sub()
                ' Decimals is "2", but both addends are drawn as whole numbers, so each generated
                ' value is read as hundredths. For example, 45 and 312 add to 357, which gives a
                ' DecimalValue of 3.57.
                Dim activity As New AdvancedAddition With {.NumberOfExercises = 12, .Decimals = "2"}
                activity.Addend1.RangeLow = 10
                activity.Addend1.RangeHigh = 99
                activity.Addend2.RangeLow = 100
                activity.Addend2.RangeHigh = 999
                activity.ExerciseSetGenerate()
                Assert.Equal(12, activity.NumberSet.Groups.Count)
                For Each group As NumberGroup In activity.NumberSet.Groups
                    ' Both ends of each addend range are inclusive, so 10 and 99 are allowed
                    ' values for the first addend.
                    Assert.InRange(group.Numbers(0).GeneratedValue, 10L, 99L)
                    Assert.InRange(group.Numbers(1).GeneratedValue, 100L, 999L)
                    ' Multiplying the solution by 100 undoes the two decimal places, so it must
                    ' equal the plain sum of the two generated integers.
                    Assert.Equal(CDec(group.Numbers(0).GeneratedValue + group.Numbers(1).GeneratedValue), group.Solution.DecimalValue * 100)
                    ' FormattedValue must match the DecimalValue written with N2 in the current
                    ' culture, for example "3.57", with two places even when the last one is zero.
                    Assert.Equal(group.Solution.DecimalValue.ToString("N2", CultureInfo.CurrentCulture), group.Solution.FormattedValue)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub PrimesStartAtTwo()
        ' One is not prime, two is the smallest prime, and 49 is composite as 7×7, even though it
        ' is odd and not divisible by 3 or 5.
        Assert.False(MathUtilities.IsNumberPrime(1))
        Assert.True(MathUtilities.IsNumberPrime(2))
        Assert.False(MathUtilities.IsNumberPrime(49))
        ' PrimeFactors repeats a factor as often as it divides, in ascending order: 90 = 2 × 3 × 3
        ' × 5.
        Assert.Equal(New Long() {2, 3, 3, 5}, MathUtilities.PrimeFactors(90))
    End Sub

    <Fact>
    Public Sub FactorsLeaveOutOneAndTheNumberWhenAsked()
        ComponentsTests.WithCulture("en-US",
            Sub()
                ' With IncludeOneAndNumber set, every divisor of 12 is listed in ascending order,
                ' separated by a comma and a space. Clearing the flag removes only the two ends, 1
                ' and 12.
                Dim valueSet As New FactorsValueSet With {.NumericValue = 12, .IncludeOneAndNumber = True}
                valueSet.CalculateSolution()
                Assert.Equal("1, 2, 3, 4, 6, 12", valueSet.Solution)
                valueSet.IncludeOneAndNumber = False
                valueSet.CalculateSolution()
                Assert.Equal("2, 3, 4, 6", valueSet.Solution)
            End Sub)
    End Sub

    <Fact>
    Public Sub RandomLongStaysInsideTheRangeAndReachesBothEnds()
        ' There are 246 possible values from 5 to 250. If the 20000 draws are spread evenly, the
        ' chance of never seeing one end is about e^-81. A missing end therefore points to an
        ' off-by-one bound rather than to chance.
        Dim ranges As TCollection(Of DigitRange) = MathUtilities.SetRanges(5, 250)
        Dim seen As New HashSet(Of Long)
        For i As Integer = 1 To 20000
            Dim value As Long = MathUtilities.GetRandomLong(5, 250, DistributionEnumeration.Normal, ranges)
            ' Every single draw must stay inside the inclusive range, not just the draws seen at
            ' the end.
            Assert.InRange(value, 5L, 250L)
            seen.Add(value)
        Next
        Assert.Contains(5L, seen)
        Assert.Contains(250L, seen)
    End Sub

    <Fact>
    Public Sub BalancedDrawsGiveSmallNumbersAsOftenAsLargeOnes()
        ' SetRanges splits 1 to 999 into one range per digit count: 1–9, 10–99 and 100–999. The
        ' first range starts at the requested low and the last ends at the requested high.
        Dim ranges As TCollection(Of DigitRange) = MathUtilities.SetRanges(1, 999)
        Assert.Equal(New Long() {1, 10, 100}, ranges.Select(Function(r) r.Min).ToArray())
        Assert.Equal(New Long() {9, 99, 999}, ranges.Select(Function(r) r.Max).ToArray())
        ' Balanced draws give the three digit-count ranges equal shares, so about 1000 of 3000
        ' draws fall below 10. The 800–1200 band allows for random spread.
        Dim oneDigit As Integer
        For i As Integer = 1 To 3000
            If MathUtilities.GetRandomLong(1, 999, DistributionEnumeration.Balanced, ranges) < 10 Then oneDigit += 1
        Next
        ' A third of the draws, where Normal would give about 1 in 100.
        Assert.InRange(oneDigit, 800, 1200)
    End Sub

    <Fact>
    Public Sub NegativeRangesSplitAtEachDigitCount()
        ' Negative numbers split by digit count too. −15 to −10 holds the two-digit negatives and
        ' −9 to −1 the one-digit ones. Zero opens the non-negative range. The outer ranges are
        ' clipped to the requested −15 and 3 instead of running to −99 and 9.
        Dim ranges As TCollection(Of DigitRange) = MathUtilities.SetRanges(-15, 3)
        Assert.Equal(New Long() {-15, -9, 0}, ranges.Select(Function(r) r.Min).ToArray())
        Assert.Equal(New Long() {-10, -1, 3}, ranges.Select(Function(r) r.Max).ToArray())
    End Sub

    <Fact>
    Public Sub ScrambledIntegersAndIndexArraysHoldEachIndexEvenly()
        ' Sorting the 16 scrambled integers must give exactly 0 to 15, so the result is a
        ' permutation with no repeats or gaps.
        Assert.Equal(Enumerable.Range(0, 16), MathUtilities.GetScrambledIntegers(16).OrderBy(Function(i) i))
        ' Asking for 10 indexes over 4 slots returns 10 entries. The first block of four holds
        ' each of 0 to 3 once.
        Dim indexes As ArrayList = MathUtilities.GetRandomIndexArray(4, 10)
        Assert.Equal(10, indexes.Count)
        Assert.Equal(Enumerable.Range(0, 4), indexes.GetRange(0, 4).Cast(Of Integer).OrderBy(Function(i) i))
        ' The choices are separated by "|". With 5 choices and 200 entries, each choice appears
        ' exactly 200 / 5 = 40 times; the test checks this for 8.
        Dim denominators() As Integer = MathUtilities.GetRandomIntegerArray("3|4|5|6|8", 200)
        Assert.Equal(40, denominators.Count(Function(d) d = 8))
    End Sub

    <Fact>
    Public Sub MagicSquareHintsFallOnDistinctCells()
        ' The 16 numbers are added in order to fill a 4×4 square before hints are set.
        Dim valueSet As New MagicSquaresValueSet With {.SquareSize = MagicSquaresSizeEnumeration.FourXFour}
        For i As Integer = 1 To 16
            valueSet.Numbers.Add(New MagicSquaresNumber With {.Value = i})
        Next
        ' If two hints fell on the same cell, fewer than 12 numbers would be marked. So the count
        ' of 12 shows that every hint lands on a different cell.
        valueSet.SetHints(12)
        Assert.Equal(12, valueSet.Numbers.Where(Function(n) n.IsHint).Count())
    End Sub

    <Fact>
    Public Sub LowAboveHighIsTakenDownToHigh()
        ' Both versions, one for Integer and one for Long, lower a low that exceeds the high down
        ' to the high (9 becomes 7). A low already below the high, such as 3 under 7, is returned
        ' unchanged.
        Assert.Equal(7, MathUtilities.CheckMinValue(9, 7))
        Assert.Equal(3L, NumberSet.CheckMinValue(3L, 7L))
    End Sub

    <Fact>
    Public Sub NumbersFormatInTheCurrentCulture()
        ComponentsTests.WithCulture("de-DE",
            Sub()
                ' ModifiedValue 123450 with two decimal places means 123450 / 10^2 = 1234.5. In
                ' de-DE the group separator is "." and the decimal separator is ",". Padding keeps
                ' the trailing zero.
                Dim number As New Number With {.ModifiedValue = 123450, .DecimalPlaces = 2, .DecimalPadding = True}
                number.SetDecimalFormatting()
                Assert.Equal(1234.5D, number.DecimalValue)
                Assert.Equal("1.234,50", number.FormattedValue)
                number.DecimalPadding = False
                ' Without padding, SetFormatting drops the trailing zero but keeps the group
                ' separator, which gives "1.234,5".
                number.SetFormatting()
                Assert.Equal("1.234,5", number.FormattedValue)
                Assert.True(MathUtilities.IsDecimalSeparator(","c))
                ' GetDecimalValue writes 37 as two decimal places behind the culture's separator.
                ' FormatNumber pads 0.5 to two places, which gives "0,50".
                Assert.Equal(",37", MathUtilities.GetDecimalValue(37, 2))
                Assert.Equal("0,50", MathUtilities.FormatNumber(0.5D, 2, True))
            End Sub)
        ComponentsTests.WithCulture("en-US",
            Sub()
                ' With Currency set, 250 at two places becomes 2.50 and is written with the en-US
                ' currency symbol.
                Dim number As New Number With {.ModifiedValue = 250, .DecimalPlaces = 2, .Currency = True}
                number.SetDecimalFormatting()
                Assert.Equal("$2.50", number.FormattedValue)
            End Sub)
    End Sub

    <Fact>
    Public Sub NumbersAndTheDivisionSignFollowTheOptions()
        ' AppSettings is shared, so it is created if no earlier test has done so. The two options
        ' changed below are saved first and restored in Finally, so later tests see them
        ' unchanged.
        If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
        Dim settings As MyApplicationSettings = FormWorkspace.AppSettings
        Dim grouping As Boolean = settings.DigitGrouping
        Dim division As Integer = settings.HorizontalDivisionFormat
        Try
            ComponentsTests.WithCulture("de-DE",
                Sub()
                    ' Only the DigitGrouping option decides whether the de-DE group separator is
                    ' written. The decimal comma stays either way.
                    settings.DigitGrouping = True
                    Assert.Equal("1.234,5", MathUtilities.NumberToCurrentCultureFormat(1234.5D))
                    settings.DigitGrouping = False
                    Assert.Equal("1234,5", MathUtilities.NumberToCurrentCultureFormat(1234.5D))
                End Sub)
            ' A HorizontalDivisionFormat of 2 makes GetOperand return "/" as the division sign.
            settings.HorizontalDivisionFormat = 2
            Assert.Equal("/", MathUtilities.GetOperand(QuickFactsOperationEnumeration.Division))
        Finally
            settings.DigitGrouping = grouping
            settings.HorizontalDivisionFormat = division
        End Try
    End Sub

    <Fact>
    Public Sub SavedNumbersReadTheSameInEveryCulture()
        ComponentsTests.WithCulture("de-DE",
            Sub()
                ' "-1234" must parse to the same integer under de-DE, whose separators differ from
                ' the invariant ones. The shared function and the extension form are both checked.
                Assert.Equal(-1234, MathUtilities.IntegerStringToInvariantInteger("-1234"))
                Assert.Equal(-1234, "-1234".IntegerStringToInvariantInteger())
            End Sub)
    End Sub

    <Fact>
    Public Sub DecimalPlacesCountTheDigitsTheValueCarries()
        ' Parsing with the invariant culture keeps the scale the text carries, so "3.50" stays a
        ' decimal with two places rather than 3.5.
        Dim parse As Func(Of String, Decimal) = Function(text) Decimal.Parse(text, CultureInfo.InvariantCulture)
        ' The trailing zero counts, so 3.50 has 2 places.
        Assert.Equal(2, MathUtilities.GetNumberOfDecimalPlaces(parse("3.50")))
        ' RemoveDecimals drops the point but keeps every carried digit: 35.0 has one place, which
        ' gives 350.
        Assert.Equal(350L, MathUtilities.RemoveDecimals(parse("35.0")))
        ' Only trailing zeros are removed, so 3.1400 becomes 3.14 and the scale shrinks from four
        ' places to two.
        Assert.Equal("3.14", MathUtilities.RemoveTrailingZerosInDecimal(parse("3.1400")).ToString(CultureInfo.InvariantCulture))
        ' For two decimal places, every one of the multipliers is 0.01, which is 10^-2.
        Dim multipliers() As Decimal = MathUtilities.AcquireDecimalMultipliers("2", 100)
        Assert.All(multipliers, Sub(m) Assert.Equal(0.01D, m))
    End Sub

    <Fact>
    Public Sub RoundingHandlesHalvesAndWholePlaces()
        ' A midpoint of 2.5 goes to 3 when rounded away from zero and to 2 when rounded to even.
        Assert.Equal(3D, MathUtilities.RoundMidPointAwayFromZero(2.5D, 0))
        Assert.Equal(2D, MathUtilities.RoundMidPointToEven(2.5D, 0))
        ' Negative places round left of the point. At −2, 1250 is exactly halfway between 1200 and
        ' 1300: away from zero gives 1300, and to even gives 1200 because 12 is even.
        Assert.Equal(1300D, MathUtilities.RoundMidPointAwayFromZero(1250D, -2))
        Assert.Equal(1200D, MathUtilities.RoundMidPointToEven(1250D, -2))
        ' RoundToHighestValue keeps the leading digit and zeroes the rest, so 289 becomes 200, not
        ' the 300 that ordinary rounding would give.
        Assert.Equal(200L, MathUtilities.RoundToHighestValue(289))
        Assert.Equal(3D, MathUtilities.RoundToNextWholeNumber(2.5D))
    End Sub

    <Fact>
    Public Sub DigitsOfARoundingNumberKnowTheirPlace()
        ' The text is split into Digit entries carrying their place value. In "1,234.5" the digit
        ' 3 is in the tens place.
        Dim digitized As New DigitizedNumber
        digitized.NumberToDigits("1,234.5", 1)
        Dim tens As Digit = digitized.Digits.First(Function(d) d.PlaceValue = "Ten (10)")
        Assert.Equal("3", tens.StringValue)
        ' The tens place is one position left of the point, so its RoundingDecimals is −1,
        ' matching the negative places used in rounding above.
        Assert.Equal(-1, tens.RoundingDecimals)
        ' The entry at index 1 comes from the comma in "1,234.5", which is not a numeric digit.
        Assert.False(digitized.Digits(1).NumericValue)
    End Sub

    <Fact>
    Public Sub RomanNumeralsAndLetters()
        ' 1994 is M + CM + XC + IV, that is 1000 + 900 + 90 + 4, using the subtractive pairs.
        Assert.Equal("MCMXCIV", MathUtilities.ConvertToRoman(1994))
        ' 27, one past the 26 letters, gives a two-letter result, AA.
        Assert.Equal("AA", MathUtilities.GetLetterForNumber(27))
    End Sub

    <Fact>
    Public Sub ClonedCollectionsShareNoElements()
        ' Changing the copy's element must leave the original's element at 5, so Clone copies the
        ' elements instead of sharing them.
        Dim original As New TCollection(Of Number)
        original.Add(New Number With {.GeneratedValue = 5})
        Dim copy As TCollection(Of Number) = CType(original.Clone(), TCollection(Of Number))
        copy(0).GeneratedValue = 9
        Assert.Equal(5L, original(0).GeneratedValue)

        Dim numbers As New NumberSet
        Dim group As New NumberGroup
        group.Numbers.Add(New Number With {.GeneratedValue = 1})
        numbers.Groups.Add(group)
        ' The same holds one level deeper: the cloned NumberSet's groups and their numbers are
        ' separate objects from the original's.
        Dim clonedSet As NumberSet = CType(numbers.Clone(), NumberSet)
        clonedSet.Groups(0).Numbers(0).GeneratedValue = 2
        Assert.Equal(1L, numbers.Groups(0).Numbers(0).GeneratedValue)
    End Sub

    <Fact>
    Public Sub DuplicateGroupsAreFoundOnlyAmongEarlierOnes()
        ' Two groups with the same values, {2, 3}, are built so that the second repeats the first.
        Dim numbers As New NumberSet
        For Each values As Long() In {New Long() {2, 3}, New Long() {2, 3}}
            Dim group As New NumberGroup
            For Each value As Long In values
                group.Numbers.Add(New Number With {.GeneratedValue = value})
            Next
            numbers.Groups.Add(group)
        Next
        ' CheckForDuplicates compares a group only with the groups before its index. Group 0 has
        ' nothing before it, so it is not a duplicate. Group 1 matches group 0.
        Assert.False(numbers.CheckForDuplicates(0, numbers.Groups(0)))
        Assert.True(numbers.CheckForDuplicates(1, numbers.Groups(1)))
        ' Two values drawn from 1 to 1 can only repeat: the second group counts as a duplicate.
        Assert.Equal(1, numbers.GenerateNumberPairs2(1, 1, DistributionEnumeration.Normal, 1, 1, DistributionEnumeration.Normal))
    End Sub

    <Fact>
    Public Sub DivisionTableKeepsTheRemainder()
        ' The 2×2 table has cells 0 to 3. Cells 1 and 2 hold the operands and the result goes to
        ' cell 3.
        Dim table As New ValuesTable With {.Columns = 2, .Rows = 2}
        table.Cells(1).Value = 17
        table.Cells(2).Value = 5
        table.DivideValues()
        ' 17 = 3 × 5 + 2, so DivideValues stores the whole quotient 3 and keeps 2 as the cell's
        ' Remainder.
        Assert.Equal(3, table.Cells(3).Value)
        Assert.Equal(2, table.Cells(3).Remainder)
        ' SubtractValues overwrites the result cell from the same operands: 17 − 5 = 12.
        table.SubtractValues()
        Assert.Equal(12, table.Cells(3).Value)
    End Sub

    <Fact>
    Public Sub ElementIndexesFollowTheirPlaces()
        Dim elements As New DocData.ElementCollection
        Dim first As New DocData.LineSpaceElement
        Dim second As New DocData.LineSpaceElement
        Dim inserted As New DocData.LineSpaceElement
        elements.Add(first)
        elements.Add(second)
        ' Inserting before position 1 gives the new element index 1 and moves the second element
        ' to index 2.
        elements.InsertBefore(1, inserted)
        Assert.Equal(New Integer() {0, 1, 2}, {first.Index, inserted.Index, second.Index})
        ' Removing position 0 renumbers every later element down by one.
        elements.RemoveItemAt(0)
        Assert.Equal(New Integer() {0, 1}, {inserted.Index, second.Index})
        ' An element removed earlier can be added back. InsertAfter position 1 places it at index
        ' 2.
        elements.InsertAfter(1, first)
        Assert.Equal(2, first.Index)
    End Sub

    <Fact>
    Public Sub SavedCollectionsReadBackElementByElement()
        ' The two units must come back in the order written, so their values 0.25 and 1 are
        ' checked as an ordered array.
        Dim units As New TCollection(Of Money.CurrencyUnit)
        For Each value As Decimal In {0.25D, 1D}
            units.Add(New Money.CurrencyUnit With {.Value = value, .IsActive = True})
        Next
        Dim text As New StringWriter
        Using writer As New XmlTextWriter(text)
            ' The collection is written inside a wrapping valueSet element, so the reader below
            ' starts from that element.
            writer.WriteStartElement("valueSet", "http://www.zallalor.com")
            units.WriteXml(writer, "CurrencyUnits")
            writer.WriteEndElement()
        End Using
        ' SelectChildren on the root followed by MoveNext places the iterator on the valueSet
        ' element. ReadXml then finds the CurrencyUnits collection under it, by collection name
        ' and item type name.
        Dim iterator As XPathNodeIterator = New XPathDocument(New StringReader(text.ToString())).CreateNavigator().SelectChildren(XPathNodeType.Element)
        iterator.MoveNext()
        Dim read As New TCollection(Of Money.CurrencyUnit)
        read.ReadXml(iterator, "CurrencyUnits", "Money.CurrencyUnit")
        Assert.Equal(New Decimal() {0.25D, 1D}, read.Select(Function(unit) unit.Value).ToArray())
    End Sub

    <Fact>
    Public Sub SavedSettingsReadBackThePrintMenuAndHiddenMessages()
        ' The settings file lives in the user's application data folder, so the test keeps its
        ' previous bytes. Finally restores them, or deletes the file if there was none, so the
        ' user's own settings survive.
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Brightfield Works\Math Resource Studio 6\appsettings.xml"
        Dim before As Byte() = If(File.Exists(path), File.ReadAllBytes(path), Nothing)
        Try
            If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
            ' Made the way the main window makes its settings at start.
            Dim saved As New MyApplicationSettings With {.Numbering = New NumberingProperties}
            ' One print setting and one hidden-message flag are given non-default values, so
            ' reading them back shows they were stored.
            saved.MyPrintDialogSettings.PrintDocuments = 3
            saved.MyInfoPops.HidePrintWarning = True
            saved.WriteProperties()
            ' A separate settings object reads the file, so the assertions cannot pass by reusing
            ' values still held in memory.
            Dim read As New MyApplicationSettings With {.Numbering = New NumberingProperties}
            read.ReadProperties()
            Assert.Equal(3, read.MyPrintDialogSettings.PrintDocuments)
            Assert.True(read.MyInfoPops.HidePrintWarning)
        Finally
            If before Is Nothing Then File.Delete(path) Else File.WriteAllBytes(path, before)
        End Try
    End Sub

    <Fact>
    Public Sub RecentDocumentsReadBackWhatWasSaved()
        ' A single recent document is written inside an ApplicationSettings element, which matches
        ' where the settings file keeps the list.
        Dim documents As New RecentDocumentCollection
        documents.Add(New RecentDocument With {.FilePath = "/a/b.ro6", .FileName = "b.ro6", .FileFolder = "/a"})
        Dim text As New StringWriter
        Using writer As New XmlTextWriter(text)
            writer.WriteStartElement("ApplicationSettings", "http://www.zallalor.com")
            documents.WriteProperties(writer)
            writer.WriteEndElement()
        End Using
        ' The iterator is moved onto the ApplicationSettings element before ReadProperties.
        ' Reading must give exactly one document with the same path and folder.
        Dim iterator As XPathNodeIterator = New XPathDocument(New StringReader(text.ToString())).CreateNavigator().SelectChildren(XPathNodeType.Element)
        iterator.MoveNext()
        Dim read As New RecentDocumentCollection
        read.ReadProperties(iterator)
        Assert.Equal("/a/b.ro6", read.Single().FilePath)
        Assert.Equal("/a", read(0).FileFolder)
    End Sub

End Class
