Imports System.Reflection
Imports System.Windows.Forms
Imports System.Text
Imports System.Xml
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.AdvancedOps
Imports ZallaLor.MathResourceStudio6.BasicNumberOperations
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' The rules the number facts and operations activities keep when they make exercises.
''' </summary>
Public Class NumberFactsRuleTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for every test, so each test starts with the
    ''' workspace shown and its settings loaded.
    ''' </summary>
    Public Sub New()
        StartWorkspace()
    End Sub

    ''' <summary>Shows My.Forms.FormWorkspace, which loads the settings every activity reads.</summary>
    Friend Shared Function StartWorkspace() As FormWorkspace
        ' The My.MyProject type is reached through reflection and its Forms property is
        ' non-public. That is why it is read with NonPublic binding flags.
        Dim myProject As Type = GetType(FormWorkspace).Assembly.GetType("ZallaLor.MathResourceStudio6.My.MyProject")
        Dim forms As Object = myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        ' Reading the FormWorkspace property of My.Forms returns the default instance, creating it
        ' on first access. Later calls therefore get the same window.
        Dim workspace As FormWorkspace = CType(forms.GetType().GetProperty("FormWorkspace").GetValue(forms), FormWorkspace)
        workspace.Show()
        ' DoEvents processes the messages the window queued while showing, before any activity
        ' reads the settings.
        Application.DoEvents()
        Return workspace
    End Function

    ''' <summary>
    ''' Values returns a group's generated values in the order they are held, for example divisor
    ''' then dividend in division.
    ''' </summary>
    Private Shared Function Values(group As MyMath.NumberGroup) As Long()
        Return group.Numbers.Cast(Of MyMath.Number)().Select(Function(n) n.GeneratedValue).ToArray()
    End Function

    <Fact>
    Public Sub BasicDivisionDividesEvenlyWithinTheDivisorAndQuotientRanges()
        ' Divisors are drawn from 2 to 5 and quotients from 6 to 9. Each dividend is divisor ×
        ' quotient, so 4 and 7 give 28.
        Dim division As New BasicDivision With {.NumberOfExercises = 30}
        division.Divisor.RangeLow = 2 : division.Divisor.RangeHigh = 5
        division.Quotient.RangeLow = 6 : division.Quotient.RangeHigh = 9
        ' The steps are called one after another: numbers, rounding, formatting, then the
        ' exercises that read them.
        division.GenerateNewData()
        division.SetRounding()
        division.SetFormatting()
        division.CreateExercises()
        Assert.Equal(30, division.NumberSet.Groups.Count)
        For Each exercise As BasicDivisionExercise In division.Items
            Dim pair As Long() = Values(exercise.NumberGroup)
            Assert.InRange(pair(0), 2, 5)
            ' pair(0) is the divisor and pair(1) the dividend. A zero remainder shows every
            ' exercise divides evenly.
            Assert.Equal(0, pair(1) Mod pair(0))
            Assert.InRange(pair(1) \ pair(0), 6, 9)
            ' The stored solution must be the whole quotient, as a decimal.
            Assert.Equal(CDec(pair(1) \ pair(0)), exercise.NumberGroup.Solution.DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub BasicMultiplicationKeepsItsRangesAndALowAboveTheHighGivesTheHigh()
        Dim multiplication As New BasicMultiplication With {.NumberOfExercises = 20}
        multiplication.Multiplicand.RangeLow = 3 : multiplication.Multiplicand.RangeHigh = 7
        ' The multiplier's low of 9 exceeds its high of 4 and is lowered to 4. Every multiplier is
        ' therefore 4, while multiplicands range over 3 to 7.
        multiplication.Multiplier.RangeLow = 9 : multiplication.Multiplier.RangeHigh = 4
        multiplication.GenerateNewData()
        multiplication.SetRounding()
        multiplication.SetFormatting()
        multiplication.CreateExercises()
        For Each exercise As BasicMultiplicationExercise In multiplication.Items
            Dim pair As Long() = Values(exercise.NumberGroup)
            Assert.InRange(pair(0), 3, 7)
            ' Each product is then multiplicand × 4, for example 6 × 4 = 24.
            Assert.Equal(4L, pair(1))
            Assert.Equal(CDec(pair(0) * pair(1)), exercise.NumberGroup.Solution.DecimalValue)
        Next
        ' Only five different pairs exist for twenty exercises: the rest are counted as repeats.
        Assert.True(multiplication.ShowDuplicates)
    End Sub

    <Fact>
    Public Sub DivisionWithRemaindersLeavesLessThanTheDivisor()
        ' Dividends are three-digit numbers and divisors run from 3 to 40, so most divisions leave
        ' a remainder.
        Dim division As New AdvancedDivisionRemainders With {.NumberOfExercises = 25}
        division.Dividend.RangeLow = 100 : division.Dividend.RangeHigh = 999
        division.Divisor.RangeLow = 3 : division.Divisor.RangeHigh = 40
        division.ExerciseSetGenerate()
        For Each exercise As AdvancedOperationsExercise In division.Items
            Dim pair As Long() = Values(exercise.NumberGroup)
            Assert.InRange(pair(0), 100, 999)
            Assert.InRange(pair(1), 3, 40)
            ' The answer reads "quotient R remainder".
            Dim parts As String() = exercise.AcquireFormattedSolution().Split(New String() {" R"}, StringSplitOptions.None)
            ' AllowThousands lets the quotient text carry a group separator. The remainder after "
            ' R" is parsed as a plain integer.
            Dim quotient As Long = Long.Parse(parts(0), Globalization.NumberStyles.AllowThousands)
            Dim remainder As Long = Long.Parse(parts(1))
            ' The remainder runs from 0 to one less than the divisor. For 100 and 7, that is 14 ×
            ' 7 + 2 = 100 with remainder 2.
            Assert.InRange(remainder, 0, pair(1) - 1)
            Assert.Equal(pair(0), quotient * pair(1) + remainder)
        Next
    End Sub

    <Fact>
    Public Sub MultipleAddendsTakeTheirCountFromTheChosenCounts()
        ' Addends lists the allowed addend counts, separated by "|". Each exercise takes 3 or 5
        ' numbers, all from 10 to 20.
        Dim addends As New MultipleAddends With {.NumberOfExercises = 20, .Addends = "3|5", .RangeLow = 10, .RangeHigh = 20}
        addends.ExerciseSetGenerate()
        For Each exercise As AdvancedOperationsExercise In addends.Items
            Dim numbers As Long() = Values(exercise.NumberGroup)
            Assert.Contains(numbers.Length, {3, 5})
            Assert.All(numbers, Sub(n) Assert.InRange(n, 10, 20))
            ' The solution must be the plain sum of all its addends, whatever their count.
            Assert.Equal(CDec(numbers.Sum()), exercise.NumberGroup.Solution.DecimalValue)
        Next
    End Sub

    <Fact>
    Public Sub MixedBasicOpsKeepsSubtractionDifferencesWithinTheLimits()
        ' With Operation set to Subtraction, every group must carry Operation 1.
        Dim mixed As New MixedBasicOps With {.NumberOfExercises = 25, .Operation = MixedBasicOpsEnumerations.Subtraction}
        mixed.Minuend.RangeLow = 10 : mixed.Minuend.RangeHigh = 40
        mixed.Subtrahend.RangeLow = 1 : mixed.Subtrahend.RangeHigh = 40
        ' With the limit on, every difference must fall from 3 to 8 inclusive, for example 25 − 19
        ' = 6. This holds even though the subtrahend range 1–40 allows much larger gaps.
        mixed.LimitDifferences.Limit = True
        mixed.LimitDifferences.MinimumDifference = 3
        mixed.LimitDifferences.MaximumDifference = 8
        mixed.GenerateNewData()
        For Each group As MyMath.NumberGroup In mixed.NumberSet.Groups
            Assert.Equal(1, group.Operation)
            Dim pair As Long() = Values(group)
            Assert.InRange(pair(0) - pair(1), 3, 8)
        Next
    End Sub

    <Fact>
    Public Sub AdvancedSubtractionWithARoundedMinuendNeverGoesBelowZero()
        Dim subtraction As New AdvancedSubtraction With {.NumberOfExercises = 10}
        ' Only the minuend is rounded. The subtrahend is drawn from the same 150–199 range.
        subtraction.Minuend.RangeLow = 150 : subtraction.Minuend.RangeHigh = 199 : subtraction.Minuend.Round = True
        subtraction.Subtrahend.RangeLow = 150 : subtraction.Subtrahend.RangeHigh = 199
        subtraction.GenerateNewData()
        subtraction.SetRounding()
        ' Every minuend rounds to 100, below every drawn subtrahend.
        For Each group As MyMath.NumberGroup In subtraction.NumberSet.Groups
            ' The comparison uses ModifiedValue, the values after SetRounding, not the drawn ones.
            ' So the subtrahend's modified value must also stay at or below the rounded minuend.
            Assert.True(group.Numbers(0).ModifiedValue >= group.Numbers(1).ModifiedValue)
        Next
    End Sub

    <Fact>
    Public Sub AdditionSubtractionKeepsOneAddendFirstAndNeverGoesBelowZero()
        ' Four values per exercise, all from 1 to 9. The counts are passed as text.
        Dim sums As New AdditionSubtraction With {.NumberOfExercises = 15, .NumberOfValues = "4", .NumberOfSubtrahends = "4", .RangeLow = 1, .RangeHigh = 9}
        sums.GenerateNewData()
        For Each group As MyMath.NumberGroup In sums.NumberSet.Groups
            Dim numbers As List(Of MyMath.Number) = group.Numbers.Cast(Of MyMath.Number)().ToList()
            Assert.Equal(4, numbers.Count)
            ' The first number must always be an addition, so each exercise starts from a positive
            ' value.
            Assert.Equal(MyMath.NumberTypeEnumeration.Addition, numbers(0).NumberType)
            ' Four subtrahends of four values leave three.
            Assert.Equal(3, numbers.Where(Function(n) n.NumberType = MyMath.NumberTypeEnumeration.Subtraction).Count())
            ' The running total is checked after every number. A middle step such as 9 − 5 − 6 + 4
            ' would fail even though it ends at 2.
            Dim total As Long
            For Each number As MyMath.Number In numbers
                total += If(number.NumberType = MyMath.NumberTypeEnumeration.Subtraction, -number.GeneratedValue, number.GeneratedValue)
                Assert.True(total >= 0)
            Next
        Next
    End Sub

    <Fact>
    Public Sub QuickFactsTakeTheirValuesFromTheListsAndDivideEvenly()
        ' The two operation flags are joined with Or, so each value set is either a subtraction or
        ' a division. The first values come from 2, 3 and 4, the second from 5 and 6.
        Dim facts As New QuickFacts With {.NumberOfExercises = 20, .FirstValue = "2|3|4", .SecondValue = "5|6",
                                          .Operation = QuickFactsOperationEnumerations.Subtraction Or QuickFactsOperationEnumerations.Division}
        facts.GenerateNewData()
        Assert.Equal(20, facts.ValueSets.Count)
        For Each valueSet As QuickFactsValueSet In facts.ValueSets
            valueSet.CalculateSolution()
            If valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                Assert.Contains(valueSet.SecondValue, {5, 6})
                ' For division the first value is built as a product, so the solution × second
                ' value gives it back. For example, 18 ÷ 6 = 3, with 3 taken from the first list.
                Assert.Equal(valueSet.FirstValue, valueSet.Solution * valueSet.SecondValue)
                Assert.Contains(valueSet.Solution, {2, 3, 4})
            Else
                ' No first value reaches the second values: the last pair tried is kept.
                Assert.Equal(QuickFactsOperationEnumeration.Subtraction, valueSet.Operation)
                ' A kept subtraction has a negative solution, such as 2 − 5 = −3. The equality
                ' still holds.
                Assert.Equal(valueSet.FirstValue - valueSet.SecondValue, valueSet.Solution)
            End If
        Next
    End Sub

    <Fact>
    Public Sub ShuffledQuickFactsEditTheValuesTheySave()
        ' Default settings are used for the twenty facts. Shuffle reorders the value sets after
        ' generation.
        Dim facts As New QuickFacts With {.NumberOfExercises = 20}
        facts.ExerciseSetGenerate()
        facts.Shuffle()
        ' Each exercise is built again on the value set at its place, so an edit reaches what is
        ' saved and the answer-bank entry of that place.
        For i As Integer = 0 To facts.Items.Count - 1
            Dim exercise As Items.Exercise = CType(facts.Items(i), Items.Exercise)
            Assert.Equal(i, exercise.ExerciseIndex)
            ' The exercise at place i must show the solution of the value set at place i, so the
            ' shuffled order reaches both.
            Assert.Equal(CStr(facts.ValueSets(i).Solution), exercise.AcquireFormattedSolution())
        Next
    End Sub

    ''' <summary>The value sets of a fact-family set, read from what it saves.</summary>
    Private Shared Function SavedFamilies(families As FactFamilies) As List(Of Integer())
        Dim text As New StringBuilder
        ' The Using block closes the writer before the text is loaded, so the XML is complete when
        ' LoadXml reads it.
        Using stringWriter As New IO.StringWriter(text), writer As New XmlTextWriter(stringWriter)
            families.WriteElement(writer)
        End Using
        Dim document As New XmlDocument
        document.LoadXml(text.ToString())
        ' Each saved valueSet element becomes {type, value1, value2, result}, read from the child
        ' elements of the same names.
        Return document.GetElementsByTagName("valueSet").Cast(Of XmlElement)().Select(
            Function(e) New Integer() {CInt(e("factFamilyType").InnerText), CInt(e("value1").InnerText), CInt(e("value2").InnerText), CInt(e("valueResult").InnerText)}).ToList()
    End Function

    <Fact>
    Public Sub FactFamiliesJoinTheirTwoValuesByTheChosenOperation()
        ' Both values run from 2 to 9 with multiplication and division chosen, so every family is
        ' saved as type 1.
        Dim families As New FactFamilies With {.NumberOfExercises = 6, .Operation = FactFamiliesOperationEnumerations.MultiplicationDivision,
                                               .FirstValueRangeLow = 2, .FirstValueRangeHigh = 9, .SecondValueRangeLow = 2, .SecondValueRangeHigh = 9}
        families.GenerateNewData()
        Dim saved As List(Of Integer()) = SavedFamilies(families)
        Assert.Equal(6, saved.Count)
        For Each family As Integer() In saved
            Assert.Equal(1, family(0))
            Assert.InRange(family(1), 2, 9)
            Assert.InRange(family(2), 2, 9)
            ' The result is the product of the two values, for example 6 × 7 = 42.
            Assert.Equal(family(1) * family(2), family(3))
        Next

        ' A zero would be divided by: it becomes 1.
        families.FirstValueRangeLow = 0 : families.FirstValueRangeHigh = 0
        families.GenerateNewData()
        ' With the first value forced to 1, type 1 gives a result equal to the second value, for
        ' example 1 × 8 = 8.
        Assert.All(SavedFamilies(families), Sub(family) Assert.Equal(New Integer() {1, 1, family(2), family(2)}, family))

        ' With no operation chosen the families are of addition and subtraction.
        families.FirstValueRangeLow = 2 : families.FirstValueRangeHigh = 9
        ' Casting 0 to the enumeration clears every operation flag.
        families.Operation = CType(0, FactFamiliesOperationEnumerations)
        families.GenerateNewData()
        ' Type 0 families save the sum as the result, for example 4 + 5 = 9.
        Assert.All(SavedFamilies(families), Sub(family) Assert.Equal(New Integer() {0, family(1), family(2), family(1) + family(2)}, family))
    End Sub

    ''' <summary>The rows of each table an input-output set saves: input, rule value, output.</summary>
    Private Shared Function SavedTables(tables As InputOutput) As List(Of List(Of Integer()))
        Dim text As New StringBuilder
        ' Closing the writer at the end of Using completes the XML before it is loaded.
        Using stringWriter As New IO.StringWriter(text), writer As New XmlTextWriter(stringWriter)
            tables.WriteElement(writer)
        End Using
        Dim document As New XmlDocument
        document.LoadXml(text.ToString())
        ' Each inputOutputValues element is one table. Each child of it becomes a row {input1,
        ' input2, output}.
        Return document.GetElementsByTagName("inputOutputValues").Cast(Of XmlElement)().Select(
            Function(table) table.ChildNodes.Cast(Of XmlElement)().Select(
                Function(e) New Integer() {CInt(e("input1").InnerText), CInt(e("input2").InnerText), CInt(e("output").InnerText)}).ToList()).ToList()
    End Function

    <Fact>
    Public Sub InputOutputTablesFollowOneRuleWithWholeQuotients()
        ' The first range gives the outputs, 1 to 12, and the second gives the divisor, 2 to 9.
        ' Inputs are built as their products.
        Dim tables As New InputOutput With {.NumberOfExercises = 8, .Operation = InputOutputOperationEnumerations.Division,
                                            .FirstValueRangeLow = 1, .FirstValueRangeHigh = 12, .SecondValueRangeLow = 2, .SecondValueRangeHigh = 9}
        tables.GenerateNewData()
        Dim saved As List(Of List(Of Integer())) = SavedTables(tables)
        Assert.Equal(8, saved.Count)
        For Each rows As List(Of Integer()) In saved
            ' Every one of the eight saved tables has four rows.
            Assert.Equal(4, rows.Count)
            ' One divisor for the whole table; every input is a multiple of it.
            Assert.Single(rows.Select(Function(r) r(1)).Distinct())
            For Each row As Integer() In rows
                Assert.InRange(row(1), 2, 9)
                ' Each input is output × divisor, so with divisor 3 and output 5 the input is 15.
                Assert.Equal(row(0), row(2) * row(1))
                Assert.InRange(row(2), 1, 12)
            Next
        Next

        ' A divisor range of only 0 divides by 1.
        tables.SecondValueRangeLow = 0 : tables.SecondValueRangeHigh = 0
        tables.GenerateNewData()
        ' With the divisor forced to 1, every input equals its output.
        Assert.All(SavedTables(tables).SelectMany(Function(rows) rows), Sub(row) Assert.Equal(New Integer() {row(2), 1, row(2)}, row))
    End Sub

    <Fact>
    Public Sub MagicSquaresHaveEveryLineAddUpToTheMagicNumber()
        For Each size As MagicSquaresSizeEnumeration In {MagicSquaresSizeEnumeration.ThreeXThree, MagicSquaresSizeEnumeration.FourXFour}
            ' The base range reaches below zero and the increments run from 1 to 4. Both the 3×3
            ' and 4×4 squares must still work with negative entries.
            Dim squares As New MagicSquares With {.NumberOfExercises = 5, .SquareSize = size, .BaseRangeLow = -5, .BaseRangeHigh = 20, .IncrementRangeLow = 1, .IncrementRangeHigh = 4}
            squares.GenerateNewData()
            Dim side As Integer = If(size = MagicSquaresSizeEnumeration.ThreeXThree, 3, 4)
            For Each square As MagicSquaresValueSet In squares.ValueSets
                square.CalculateSolution()
                ' Numbers are held row by row, so the cell at row r and column c sits at index r ×
                ' side + c.
                Dim cell As Func(Of Integer, Integer, Integer) = Function(row, column) square.Numbers(row * side + column).Value
                For i As Integer = 0 To side - 1
                    ' i is copied to line so each lambda uses a variable of this iteration rather
                    ' than the loop control variable.
                    Dim line As Integer = i
                    Assert.Equal(square.MagicNumber, Enumerable.Range(0, side).Sum(Function(c) cell(line, c)))
                    Assert.Equal(square.MagicNumber, Enumerable.Range(0, side).Sum(Function(r) cell(r, line)))
                Next
                ' Both diagonals must also reach the magic number: the main one at (d, d) and the
                ' other at (d, side − 1 − d).
                Assert.Equal(square.MagicNumber, Enumerable.Range(0, side).Sum(Function(d) cell(d, d)))
                Assert.Equal(square.MagicNumber, Enumerable.Range(0, side).Sum(Function(d) cell(d, side - 1 - d)))
                ' All side² cell values must be distinct: 9 for 3×3 and 16 for 4×4.
                Assert.Equal(side * side, square.Numbers.Cast(Of MagicSquaresNumber)().Select(Function(n) n.Value).Distinct().Count())
            Next
        Next
    End Sub

    ''' <summary>
    ''' A question from its pieces, solved: a number, "^n" an exponent, any other text a sign or bracket.
    ''' </summary>
    Private Shared Function Solve(maxDecimalPlaces As Integer, ParamArray pieces As Object()) As String
        ' The table maps each sign or bracket text to its component type. Text not in it fails the
        ' lookup.
        Dim types As New Dictionary(Of String, AdvancedOpsComponentTypeEnumeration) From {
            {"(", AdvancedOpsComponentTypeEnumeration.LeftParenthesis}, {")", AdvancedOpsComponentTypeEnumeration.RightParenthesis},
            {"[", AdvancedOpsComponentTypeEnumeration.LeftBracket}, {"]", AdvancedOpsComponentTypeEnumeration.RightBracket},
            {"*", AdvancedOpsComponentTypeEnumeration.SymbolMultiply}, {"/", AdvancedOpsComponentTypeEnumeration.SymbolDivision},
            {"+", AdvancedOpsComponentTypeEnumeration.SymbolAddition}, {"-", AdvancedOpsComponentTypeEnumeration.SymbolSubtraction}}
        Dim components As New MyCollections.TCollection(Of ParseComponent)
        For Each piece As Object In pieces
            ' Any Integer piece, including a negative such as −3, becomes a whole-number component
            ' holding its text.
            If TypeOf piece Is Integer Then
                components.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(piece)))
            ElseIf CStr(piece).StartsWith("^") Then
                ' "^2" becomes an exponent component holding only "2". It applies to the component
                ' before it.
                components.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, CStr(piece).Substring(1)))
            Else
                components.Add(New ParseComponent(types(CStr(piece)), CStr(piece)))
            End If
        Next
        ' MaxDecimalPlaces limits the places in the solution, as the 10 / 3 case shows.
        Dim expression As New MultipleOperationsExpression With {.MaxDecimalPlaces = maxDecimalPlaces}
        expression.AddParseComponents(components)
        ' Process evaluates the components added just before, and Solution then holds the answer
        ' as text.
        expression.Process()
        Return expression.Solution
    End Function

    <Fact>
    Public Sub MultipleOperationsFollowTheOrderOfOperations()
        ' The exponent applies to the bracket before multiplication: 2 × (3 + 4)^2 = 2 × 49 = 98.
        Assert.Equal("98", Solve(3, 2, "*", "(", 3, "+", 4, ")", "^2"))
        ' Multiplication comes before addition: 2 + 3 × 4 = 14, not 20.
        Assert.Equal("14", Solve(3, 2, "+", 3, "*", 4))
        ' A number before a bracket multiplies it: 2(3 + 4) is 14.
        Assert.Equal("14", Solve(3, 2, "(", 3, "+", 4, ")"))
        ' So does a number between a closer and an opener: (1 + 1)3(2) is 12.
        Assert.Equal("12", Solve(3, "(", 1, "+", 1, ")", 3, "(", 2, ")"))
        ' Square brackets group like parentheses: −3 − (8 / 2) = −7.
        Assert.Equal("-7", Solve(3, -3, "-", "[", 8, "/", 2, "]"))
        ' 10 / 3 limited to two places gives 3.33, written in the current culture.
        Assert.Equal((3.33D).ToString("0.00", Globalization.CultureInfo.CurrentCulture), Solve(2, 10, "/", 3))
        ' The bracket comes to 0, and dividing by it gives the text "Invalid Expression" instead
        ' of a number.
        Assert.Equal("Invalid Expression", Solve(3, 5, "/", "(", 2, "-", 2, ")"))
    End Sub

    <Fact>
    Public Sub MultipleOperationsUpdateShowsTheChosenMultiplicationSign()
        Dim operations As New MultipleOperations With {.NumberOfExercises = 6}
        ' Collects the displayed value of every multiplication sign across all expressions, in
        ' order.
        Dim signs As Func(Of List(Of String)) = Function() operations.Expressions.Cast(Of MultipleOperationsExpression)().SelectMany(
            Function(e) e.DisplayComponents.Cast(Of DisplayComponent)()).Where(
            Function(c) c.DisplayType = AdvancedOpsComponentTypeEnumeration.SymbolMultiply).Select(Function(c) c.Value).ToList()
        operations.ExerciseSetGenerate()
        ' The first multiplication sign shown before the option changes is kept for comparison.
        Dim cross As String = signs().First()
        ' The option's row updates the set: same numbers, the dot for every product.
        operations.UseDotForMultiplication = True
        operations.ExerciseSetUpdate()
        Assert.Single(signs().Distinct())
        ' After the update every product shows the same sign, and that sign differs from the one
        ' shown before.
        Assert.NotEqual(cross, signs().First())
    End Sub

    <Fact>
    Public Sub CircleDrillDivisionRingsHoldWholeMultiplesOfTheTarget()
        ' The target is 4 and the ring values are 3 and 7.
        Dim drill As New CircleDrills.CircleDrillValueSet With {.Target = 4, .Operation = 3}
        drill.AddValues(New List(Of Decimal) From {3D, 7D})
        drill.CalculateSolution()
        ' The shown values are multiples of the target, 12 and 28, so each division in the drill
        ' comes out whole.
        Assert.Equal({"12", "28"}, {drill.AcquireValue(0), drill.AcquireValue(1)})
        ' Solving gives back the ring values: 12 ÷ 4 = 3 and 28 ÷ 4 = 7.
        Assert.Equal({"3", "7"}, {drill.AcquireSolution(0), drill.AcquireSolution(1)})
    End Sub

End Class
