' Generates, lays out and saves across-downs puzzles. Each exercise is a 49-item value set in
' which nine operands are joined by signs, every row and column of three operands gets a total,
' and one corner cell totals the totals. GenerateNewData fills ValueSets according to Operation
' and the range. CreateExercises wraps each set in an AcrossDownsExercise, CreateStructure builds
' each exercise's 7 by 7 table, and RefreshStructure applies fonts, colors and CellSize before
' sizing the tables. ValueSets is the shared state: generation, file reading and Shuffle all
' rebuild Items from it, so the exercise list has to be recreated whenever it changes.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid

Namespace Puzzles
Public Class AcrossDowns
    Inherits ExerciseSet

    ''' <summary>
    ''' One value set per exercise. Items is rebuilt from this list, and it is the data written to
    ''' and read from the ValueSets XML element.
    ''' </summary>
    Private _valueSets As New TCollection(Of AcrossDownsValueSet)

    Public ReadOnly Property ValueSets As TCollection(Of AcrossDownsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _operation As AcrossDownsOperationEnumeration = AcrossDownsOperationEnumeration.Addition

    ''' <summary>
    ''' The three display strings label the radio buttons that GetProperties shows, and their count
    ''' sets that row's height multiplier.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Addition and Subtraction")>
    Public Property Operation As AcrossDownsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As AcrossDownsOperationEnumeration)
            _operation = value
        End Set
    End Property

    Private _rangeHigh As Integer = 10

    ''' <summary>
    ''' The validator keeps this within -999 to 999. A grand total adds at most nine operands, so
    ''' even 9 × 999 = 8,991 stays far inside Integer.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
	Public Property RangeLow As Integer
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Integer)
			_rangeLow = value
		End Set
	End Property

    Private _cellSize As Integer = 40

    ''' <summary>
    ''' The validator keeps this within 25 to 100. Only RefreshStructure reads it; generation does
    ''' not.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
    Public Property CellSize As Integer
        Get
            Return _cellSize
        End Get
        Set(ByVal value As Integer)
            _cellSize = value
        End Set
    End Property

    ''' <summary>
    ''' Inserts this puzzle's four options between the shared initial and final property groups.
    ''' Operation and both range rows are tagged ExerciseSetGenerate because GenerateNewData reads
    ''' them. Cell Size is tagged Refresh because only RefreshStructure uses it.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim enumerator As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing

        enumerator = GetInitialProperties(propGrid)

        pe = propGrid.AppendProperty(enumerator, 3, "Operation", Me, "Operation", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one line of height per displayed value, so all three radio buttons fit.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Comment = "Sets the operation for the across-downs."
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		Dim rangeString As String
        ' Builds the "-999 to 999" text in the user's number format and shares it between both
        ' range comments.
        rangeString = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)

		pe = propGrid.AppendProperty(enumerator, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(enumerator, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(enumerator, 5, "Cell Size", Me, "CellSize", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		pe.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
		pe.Property.Tag = PropertyTagEnumeration.Refresh

		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' Together with the field initializers, a new set starts as two Addition exercises over 1 to
	''' 10, with 40-hundredths cells and no answer bank.
	''' </summary>
	Public Sub New()
		ElementName = "Puzzles.AcrossDowns"
		Name = "Across-Downs"
		NumberOfExercises = 2
        Instructions.Text = "Solve."
        HasAnswerBank = False
	End Sub

	''' <summary>
	''' The order matters: new value sets come first, then exercises that wrap them, then their
	''' tables, and only then does the base class run.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Rebuilds exercises and tables from whatever ValueSets holds, then formats and sizes them
	''' before the base class uses the width.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	''' <summary>
	''' The base refresh runs first here, whereas ExerciseSetUpdate refreshes the tables before
	''' calling the base.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	Public Overrides Sub ExerciseSetUpdate()
		RefreshStructure()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Replaces every value set with NumberOfExercises new ones built for the current Operation.
	''' Each new set is retried until it does not repeat an earlier set's corner values.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim valueSet As AcrossDownsValueSet
		Dim rangeLow As Integer = Me.RangeLow
		Dim rangeHigh As Integer = Me.RangeHigh

		' The low end is passed through CheckMinValue against the high end before any value is
		' drawn.
		rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)

		ValueSets.Clear()
		' Counts sets that were accepted even though they matched an earlier one.
		DuplicateCount = 0

		For i As Integer = 0 To NumberOfExercises - 1
		' j counts attempts for this exercise alone and restarts at zero for each one.
		Dim j As Integer = 0
			Do
				valueSet = New AcrossDownsValueSet
				Select Case Operation
					Case AcrossDownsOperationEnumeration.Addition
                        valueSet.AddItems(GetAdditionValues(rangeLow, rangeHigh))
                    Case AcrossDownsOperationEnumeration.Subtraction
                        valueSet.AddItems(GetSubtractionValues(rangeLow, rangeHigh))
                    Case AcrossDownsOperationEnumeration.AdditionSubtraction
                        valueSet.AddItems(GetAdditionSubtractionValues(rangeLow, rangeHigh))
                End Select

                ' A new set ends the attempts at once. A repeat is thrown away unless this is
                ' attempt 1000 (the 1,001st), when it is kept and counted. So each exercise always
                ' gets exactly one set; if all 1,001 draws repeat, the last one is added and
                ' DuplicateCount rises by one.
                If IsDuplicate(valueSet) = False Then
					ValueSets.Add(valueSet)
					Exit Do
				Else
					If j = 1000 Then
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If
				j += 1
			Loop Until j > 1000
		Next

        ' This method only sets ShowDuplicates to True; it does not clear it when no repeats
        ' occur.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Two sets count as the same when item 0 and item 48 both match. The other 47 items are not
    ''' compared, so sets that differ only in their inner cells are still treated as repeats. In
    ''' subtraction sets, item 0 holds the grand total after the swaps.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As AcrossDownsValueSet) As Boolean
        For i As Integer = 0 To ValueSets.Count - 1
            If ValueSets(i).Items(0).NumericValue = valueSet.Items(0).NumericValue And
                ValueSets(i).Items(48).NumericValue = valueSet.Items(48).NumericValue Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the 49 items of an addition puzzle, read as seven rows of seven. Rows 0, 2 and 4 hold
    ''' operand, sign, operand, sign, operand, equals, total. Rows 1 and 3 hold signs under columns
    ''' 0, 2, 4 and 6, and row 5 holds equals signs there. Row 6 holds the column totals, with the
    ''' total of totals at 48.
    ''' </summary>
    Private Function GetAdditionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)
        Dim answer As New TCollection(Of AcrossDownItem)
        Dim item As AcrossDownItem

        For i As Integer = 0 To 48
            item = New AcrossDownItem

            ' Items are appended in index order, so each total case can read earlier items through
            ' answer.Item, because every total comes after all the operands it uses.
            Select Case i
                Case 0, 2, 4, 14, 16, 18, 28, 30, 32
                    ' The upper bound is passed as rangeHigh + 1, the usual exclusive-upper form
                    ' of Next, so rangeHigh itself can be drawn.
                    item.NumericValue = MyRandom.Next(rangeLow, rangeHigh + 1)
                Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                    item.StringValue = My.Resources.SymbolAddition
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    item.StringValue = My.Resources.SymbolEquivalent
                Case 6
                    item.NumericValue = answer.Item(0).NumericValue +
                                        answer.Item(2).NumericValue +
                                        answer.Item(4).NumericValue
                    item.Answer = True
                Case 20
                    item.NumericValue = answer.Item(14).NumericValue +
                                        answer.Item(16).NumericValue +
                                        answer.Item(18).NumericValue
                    item.Answer = True
                Case 34
                    item.NumericValue = answer.Item(28).NumericValue +
                                        answer.Item(30).NumericValue +
                                        answer.Item(32).NumericValue
                    item.Answer = True
                Case 42
                    item.NumericValue = answer.Item(0).NumericValue +
                                        answer.Item(14).NumericValue +
                                        answer.Item(28).NumericValue
                    item.Answer = True
                Case 44
                    item.NumericValue = answer.Item(2).NumericValue +
                                        answer.Item(16).NumericValue +
                                        answer.Item(30).NumericValue
                    item.Answer = True
                Case 46
                    item.NumericValue = answer.Item(4).NumericValue +
                                        answer.Item(18).NumericValue +
                                        answer.Item(32).NumericValue
                    item.Answer = True
                ' Index 48 adds the column totals, which is the same as adding the row totals. It
                ' therefore completes both row 6 and column 6. For operands 1 to 9 at 0, 2, 4, 14,
                ' 16, 18, 28, 30 and 32, the row totals are 6, 15 and 24, the column totals are
                ' 12, 15 and 18, and item 48 is 45.
                Case 48
                    item.NumericValue = answer.Item(42).NumericValue +
                                        answer.Item(44).NumericValue +
                                        answer.Item(46).NumericValue
                    item.Answer = True
                ' Blank cells between the signs in rows 1, 3 and 5.
                Case Else
                    item.StringValue = String.Empty
            End Select

            answer.Add(item)
        Next i

        Return answer
    End Function

    ''' <summary>
    ''' Builds a full addition grid, then swaps numbers so that every row and column reads as a
    ''' subtraction that still holds. The grand total moves to the top-left, and sums move into
    ''' operand places. Only NumericValue is swapped, so the Answer flags stay on 6, 20, 34, 42, 44,
    ''' 46 and 48.
    ''' </summary>
    Private Function GetSubtractionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)
        Dim answer As New TCollection(Of AcrossDownItem)
        Dim item As AcrossDownItem
        Dim value As Integer

        For i As Integer = 0 To 48
            item = New AcrossDownItem

            Select Case i
                Case 0, 2, 4, 14, 16, 18, 28, 30, 32
                    item.NumericValue = MyRandom.Next(rangeLow, rangeHigh + 1)
                Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                    item.StringValue = My.Resources.SymbolSubtraction
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    item.StringValue = My.Resources.SymbolEquivalent
                Case 6
                    item.NumericValue = answer.Item(0).NumericValue +
                                        answer.Item(2).NumericValue +
                                        answer.Item(4).NumericValue
                    item.Answer = True
                Case 20
                    item.NumericValue = answer.Item(14).NumericValue +
                                        answer.Item(16).NumericValue +
                                        answer.Item(18).NumericValue
                    item.Answer = True
                Case 34
                    item.NumericValue = answer.Item(28).NumericValue +
                                        answer.Item(30).NumericValue +
                                        answer.Item(32).NumericValue
                    item.Answer = True
                Case 42
                    item.NumericValue = answer.Item(0).NumericValue +
                                        answer.Item(14).NumericValue +
                                        answer.Item(28).NumericValue
                    item.Answer = True
                Case 44
                    item.NumericValue = answer.Item(2).NumericValue +
                                        answer.Item(16).NumericValue +
                                        answer.Item(30).NumericValue
                    item.Answer = True
                Case 46
                    item.NumericValue = answer.Item(4).NumericValue +
                                        answer.Item(18).NumericValue +
                                        answer.Item(32).NumericValue
                    item.Answer = True
                Case 48
                    item.NumericValue = answer.Item(42).NumericValue +
                                        answer.Item(44).NumericValue +
                                        answer.Item(46).NumericValue
                    item.Answer = True
                Case Else
                    item.StringValue = String.Empty
            End Select

            answer.Add(item)
        Next i

        ' Six swaps: 0↔48, 4↔20, 2↔34, 28↔44, 14↔46 and 16↔32. With operands 1 to 9 from the
        ' addition example, row 0 becomes 45 - 24 - 15 = 6, row 2 becomes 18 - 9 - 6 = 3, row 4
        ' becomes 15 - 8 - 5 = 2, column 2 becomes 24 - 9 - 8 = 7, and row 6 becomes 12 - 7 - 4 =
        ' 1.
        value = answer.Item(48).NumericValue
        answer.Item(48).NumericValue = answer.Item(0).NumericValue
        answer.Item(0).NumericValue = value

        value = answer.Item(20).NumericValue
        answer.Item(20).NumericValue = answer.Item(4).NumericValue
        answer.Item(4).NumericValue = value

        value = answer.Item(34).NumericValue
        answer.Item(34).NumericValue = answer.Item(2).NumericValue
        answer.Item(2).NumericValue = value

        value = answer.Item(44).NumericValue
        answer.Item(44).NumericValue = answer.Item(28).NumericValue
        answer.Item(28).NumericValue = value

        value = answer.Item(46).NumericValue
        answer.Item(46).NumericValue = answer.Item(14).NumericValue
        answer.Item(14).NumericValue = value

        value = answer.Item(32).NumericValue
        answer.Item(32).NumericValue = answer.Item(16).NumericValue
        answer.Item(16).NumericValue = value

        Return answer
    End Function

    ''' <summary>
    ''' Builds a grid with mixed signs. Rows 0 and 4 and columns 0 and 4 subtract their second
    ''' operand, row 2 and column 2 subtract their third, and row 6 and column 6 only add.
    ''' </summary>
    Private Function GetAdditionSubtractionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)
        Dim answer As New TCollection(Of AcrossDownItem)
        Dim item As AcrossDownItem
        Dim value As Integer

        For i As Integer = 0 To 48
            item = New AcrossDownItem

            Select Case i
                ' Only five operands are drawn over the whole range. The others are limited by
                ' values already drawn, and every such limit is at least rangeLow, so the bounds
                ' passed to Next stay in order.
                Case 0, 4, 16, 28, 32
                    item.NumericValue = MyRandom.Next(rangeLow, rangeHigh + 1)
                ' Item 2 is at most item 0, so row 0's difference is never negative. Item 14
                ' copies item 2, so column 0's difference 0 - 14 is never negative either.
                Case 2
                    value = answer.Item(0).NumericValue
                    item.NumericValue = MyRandom.Next(rangeLow, value + 1)
                Case 14
                    item.NumericValue = answer.Item(2).NumericValue
                ' Item 18 is subtracted in row 2 from item 16 and in column 4 from item 4, so it
                ' is drawn no larger than the smaller of the two.
                Case 18
                    If answer.Item(4).NumericValue < answer.Item(16).NumericValue Then
                        value = answer.Item(4).NumericValue
                    Else
                        value = answer.Item(16).NumericValue
                    End If
                    item.NumericValue = MyRandom.Next(rangeLow, value + 1)
                ' Item 30 is subtracted in row 4 from item 28 and in column 2 from item 16, so the
                ' same rule applies.
                Case 30
                    If answer.Item(28).NumericValue < answer.Item(16).NumericValue Then
                        value = answer.Item(28).NumericValue
                    Else
                        value = answer.Item(16).NumericValue
                    End If
                    item.NumericValue = MyRandom.Next(rangeLow, value + 1)
                Case 1, 7, 11, 17, 23, 29
                    item.StringValue = My.Resources.SymbolSubtraction
                Case 3, 9, 13, 15, 21, 25, 27, 31, 43, 45
                    item.StringValue = My.Resources.SymbolAddition
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    item.StringValue = My.Resources.SymbolEquivalent
                Case 6
                    item.NumericValue = answer.Item(0).NumericValue -
                                        answer.Item(2).NumericValue +
                                        answer.Item(4).NumericValue
                    item.Answer = True
                Case 20
                    item.NumericValue = answer.Item(14).NumericValue +
                                        answer.Item(16).NumericValue -
                                        answer.Item(18).NumericValue
                    item.Answer = True
                Case 34
                    item.NumericValue = answer.Item(28).NumericValue -
                                        answer.Item(30).NumericValue +
                                        answer.Item(32).NumericValue
                    item.Answer = True
                Case 42
                    item.NumericValue = answer.Item(0).NumericValue -
                                        answer.Item(14).NumericValue +
                                        answer.Item(28).NumericValue
                    item.Answer = True
                Case 44
                    item.NumericValue = answer.Item(2).NumericValue +
                                        answer.Item(16).NumericValue -
                                        answer.Item(30).NumericValue
                    item.Answer = True
                Case 46
                    item.NumericValue = answer.Item(4).NumericValue -
                                        answer.Item(18).NumericValue +
                                        answer.Item(32).NumericValue
                    item.Answer = True
                ' For example, with items 0, 2, 4, 16, 18, 28, 30, 32 = 9, 4, 5, 7, 3, 6, 2, 8 (so
                ' item 14 = 4), the row totals are 10, 8 and 12, the column totals are 11, 9 and
                ' 10, and 48 is 30 either way.
                Case 48
                    item.NumericValue = answer.Item(42).NumericValue +
                                        answer.Item(44).NumericValue +
                                        answer.Item(46).NumericValue
                    item.Answer = True
                Case Else
                    item.StringValue = String.Empty
            End Select

            answer.Add(item)
        Next i

        Return answer
    End Function

    ''' <summary>
    ''' Replaces Items with one exercise per value set, in ValueSets order. ExerciseIndex records
    ''' that position, which EditItem later passes to the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
		Items.Clear()
		For index As Integer = 0 To ValueSets.Count - 1
			Dim exercise As New AcrossDownsExercise(ValueSets(index))
			exercise.ExerciseIndex = index
			Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Must run after CreateExercises, since each exercise builds its table from the value set it
    ''' was given.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formats and numbers every exercise in one pass, then sizes them all in a second. Both loops
    ''' have a typed loop variable, so every item must be an AcrossDownsExercise.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As AcrossDownsExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As AcrossDownsExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

	''' <summary>
	''' Reorders the value sets by a scrambled index list; for example, with three sets and indices
	''' 2, 0, 1, the old third set becomes first. Exercises and tables are then rebuilt, so
	''' ExerciseIndex follows the new order.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim vs As New TCollection(Of AcrossDownsValueSet)
		Dim exs As New ItemCollection

		Dim ints As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

		For i As Integer = 0 To ValueSets.Count - 1
			vs.Add(ValueSets(ints(i)).Clone)
			exs.Add(Items(ints(i)).Clone)
		Next

		ValueSets.Clear()
		Items.Clear()

		For Each valueSet As AcrossDownsValueSet In vs
			ValueSets.Add(valueSet.Clone)
		Next

		CreateExercises()
		CreateStructure()
	End Sub

	''' <summary>
	''' Writes this puzzle in the worksheet namespace: the General properties, then the base
	''' content, then a ValueSets element with one child per set. ReadElement reads this same
	''' layout.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		writer.WriteStartElement(ElementName, "http://www.worksheets.example")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.worksheets.example")
		For Each valueSet As AcrossDownsValueSet In ValueSets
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
	''' Reverses WriteElement. It reads the General properties and base data, then makes one value
	''' set from each child element of the first ValueSets element found. The new sets are appended
	''' to whatever ValueSets already holds.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator IsNot Nothing Then
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadElement(iterator)

			Dim it As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.worksheets.example", True)
			it.MoveNext()
			it = it.Current.SelectChildren(XPathNodeType.Element)
			If it.Count > 0 Then
				Dim it2 As XPathNodeIterator
				Dim vs As AcrossDownsValueSet

				Do While it.MoveNext
					vs = New AcrossDownsValueSet
					it2 = it.Current.SelectChildren(XPathNodeType.Element)
					vs.ReadXml(it2)
					ValueSets.Add(vs)
				Loop
			End If
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator IsNot Nothing Then
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End If
	End Sub

	''' <summary>
	''' Only exercise items of this puzzle type are edited. A True from Edit would send that
	''' exercise's solution to the answer bank at its index. AcrossDownsExercise.Edit shows a
	''' no-editor message and returns False, so this method returns False for such items.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio6.Items.Item) As Boolean
		If item IsNot Nothing Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				Dim exercise As AcrossDownsExercise = TryCast(item, AcrossDownsExercise)
				If exercise IsNot Nothing Then
					If exercise.Edit Then
						AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
						Return True
					End If

				End If
			End If
		End If

		Return False
	End Function

    ''' <summary>
    ''' MemberwiseClone shares references, so the value set list is cloned explicitly before the
    ''' Clone overload that takes the new set completes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExerciseSet As AcrossDowns = Me.MemberwiseClone

        newExerciseSet._valueSets = ValueSets.Clone

        newExerciseSet = Clone(newExerciseSet)

        Return newExerciseSet
    End Function

End Class
End Namespace
