' Builds and maintains a set of exercises in which students put a column of numbers in order.
' GenerateNewData fills ValueSets with one random column per exercise, and SetSolutions,
' CreateExercises and CreateStructure must then run in that order, since the exercise items are
' built from ValueSets. The grid properties are tagged Generate or Update to choose between
' drawing new numbers and just re-solving the existing ones. ValueSets is also what gets saved,
' loaded, shuffled and cloned, and the items are always rebuilt from it.
Option Explicit On
Option Infer Off
Imports ZallaLor.MathResourceStudio6.API
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Public Class OrderingNumbers
	Inherits ExerciseSet

	''' <summary>
	''' Holds one value set per exercise, in the same order as Items, so that index N in each refers
	''' to the same exercise.
	''' </summary>
	Private _valueSets As New TCollection(Of OrderingNumbersValueSet)
	Public ReadOnly Property ValueSets() As TCollection(Of OrderingNumbersValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' A "|"-separated list of allowed column lengths, from which AcquireNumbers picks one per
	''' exercise; the default gives every column four values.
	''' </summary>
	Private _numbers As String = 4
	<Browsable(True)> _
	<TypeConverter(GetType(ConverterGeneric))> _
	<Editor(GetType(EditorAddends), GetType(UITypeEditor))> _
	Public Property Numbers() As String
		Get
			Return _numbers
		End Get
		Set(value As String)
			_numbers = value
		End Set
	End Property

	Private _grouping As OrderingNumbersGroupingEnumeration = OrderingNumbersGroupingEnumeration.Mixed
	<Browsable(True)> _
	<PropertyValueDisplayedAs("Mixed", "Matched")> _
	Public Property Grouping() As OrderingNumbersGroupingEnumeration
		Get
			Return _grouping
		End Get
		Set(value As OrderingNumbersGroupingEnumeration)
			_grouping = value
		End Set
	End Property

	Private _order As OrderingNumbersOrderEnumeration = OrderingNumbersOrderEnumeration.LeastToGreatest
	<Browsable(True)> _
	<PropertyValueDisplayedAs("Least to Greatest", "Greatest to Least")> _
	Public Property Order() As OrderingNumbersOrderEnumeration
		Get
			Return _order
		End Get
		Set(value As OrderingNumbersOrderEnumeration)
			_order = value
		End Set
	End Property

	Private _rangeHigh As Integer = 999
	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), -9999999, 9999999)> _
	Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(value As Integer)
			_rangeHigh = value
		End Set
	End Property

	Private _rangeLow As Integer = 100
	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), -9999999, 9999999)> _
	Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(value As Integer)
			_rangeLow = value
		End Set
	End Property

	Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
	<Browsable(True)> _
	<PropertyValueDisplayedAs("Normal", "Balanced")> _
	Public Property Distribution() As DistributionEnumeration
		Get
			Return _distribution
		End Get
		Set(value As DistributionEnumeration)
			_distribution = value
		End Set
	End Property

	Private _decimals As String = 0
	<Browsable(True)> _
	<TypeConverter(GetType(ConverterGeneric))> _
	<Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
	Public Property Decimals() As String
		Get
			Return _decimals
		End Get
		Set(value As String)
			_decimals = value
		End Set
	End Property

	Public Overrides Sub GetProperties(propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim group As PropertyEnumerator = Nothing
		Dim current As PropertyEnumerator = Nothing

		group = GetInitialProperties(propGrid)

		' Generate-tagged properties change which numbers are drawn, while Order is tagged Update
		' further down because changing it only needs the existing columns re-solved.
		current = propGrid.AppendProperty(group, 1, "Numbers", Me, "Numbers", "")
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		current.Property.Comment = "Sets the number of values in each column of numbers."

		current = propGrid.AppendProperty(group, 3, "Grouping", Me, "Grouping", "")
		current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		current.Property.Value.Look = New PropertyRadioButtonLook()
		' One grid row per displayed choice, so each radio button has room.
		current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
		current.Property.Comment = "Sets the grouping format for the columns of numbers. " & _
								   "The numbers in a matched column will be in the same place-value grouping. " & _
								   "Numbers in a mixed column will be from any place-value grouping within the selected range."
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		current = propGrid.AppendProperty(group, 3, "Order", Me, "Order", "")
		current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		current.Property.Value.Look = New PropertyRadioButtonLook()
		current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
		current.Property.Comment = "Sets the direction the numbers will be ordered in."
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

		' Shows the validator's limits with the current culture's digit grouping, matching the
		' bounds on RangeHigh and RangeLow.
		Dim range As String = (-9999999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 9999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

		current = propGrid.AppendProperty(group, 1, "Range High", Me, "RangeHigh", "")
		current.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		current = propGrid.AppendProperty(group, 1, "Range Low", Me, "RangeLow", "")
		current.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		current = propGrid.AppendProperty(group, 3, "Distribution", Me, "Distribution", "")
		current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		current.Property.Value.Look = New PropertyRadioButtonLook()
		current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
		current.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		current = propGrid.AppendProperty(group, 8001, "Decimals", Me, "Decimals", "")
		current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		current.Property.Comment = "Sets the number of decimal places in the numbers."

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "OrderingNumbers"
		Name = "Ordering Numbers"
		Instructions.Text = "Order the numbers."
		HasAnswerBank = False
	End Sub


	''' <summary>
	''' Full rebuild: new numbers, then solutions, then items built from the value sets, then their
	''' layout.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		SetSolutions()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' After loading, ValueSets already came from the file, so generation is skipped and only the
	''' solutions and items are rebuilt.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(width As Integer)
		SetSolutions()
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
	''' Keeps the current numbers and only re-solves and re-lays out; Order changes are routed here.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		SetSolutions()
		RefreshStructure()
		MyBase.ExerciseSetUpdate()
	End Sub


	Public Overrides Sub GenerateNewData()
		Dim myValueSet As OrderingNumbersValueSet
		Dim rangeLowFinal As Integer = RangeLow
		Dim rangeHighFinal As Integer = RangeHigh
		Dim counter As Integer

		Dim duplicateFlag As Boolean
		Dim minValue, maxValue As Integer
		Dim newValue As Decimal
		Dim index As Integer
		Dim newMin, newMax As Integer

		Dim currentValue As Decimal
		Dim decimalPlaces As Integer

		' The multiplier table is indexed by GetRandomCounter100, and each drawn integer is
		' multiplied by an entry to give it its decimal places.
		Dim multipliers As Decimal() = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)
		Dim columns As Integer() = AcquireNumbers(Numbers)

		' The result of CheckMinValue replaces the low bound before the digit ranges are built.
		rangeLowFinal = MyMath.Utilities.CheckMinValue(rangeLowFinal, rangeHighFinal)

		Dim ranges As TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(rangeLowFinal, rangeHighFinal)
		Dim values As New TCollection(Of Decimal)

		ValueSets.Clear()
		' Counts columns that had to be accepted even though they equal an earlier column.
		DuplicateCount = 0

		For columnCounter As Integer = 0 To NumberOfExercises - 1
			' Up to 1001 attempts are made to draw a column that differs from every earlier
			' column. The last attempt is accepted even if it repeats one.
			For counter = 0 To 1000
				values.Clear()

				' Mixed draws each value independently across the whole range. In Mixed mode,
				' decimalPlaces is overwritten on every draw, so the set records the place count
				' of the last value drawn.
				If Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
					For columnNumber As Integer = 0 To columns(columnCounter) - 1
						' Up to 41 draws per slot are made to avoid repeating a value already in
						' this column.
						For c As Integer = 0 To 40
							newValue = MyMath.Utilities.GetDistributedRandomInteger(rangeLowFinal, rangeHighFinal, Distribution, ranges)
							currentValue = multipliers(MyMath.Utilities.GetRandomCounter100())
							decimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(currentValue)
							newValue = newValue * currentValue

							If Not IsDuplicate(newValue, values) Then
								values.Add(newValue)
								Exit For
							End If
						Next
					Next
				Else
					newMin = rangeLowFinal
					newMax = rangeHighFinal

					' Matched picks one digit range and narrows the bounds to it, but only where
					' its limit lies strictly inside the current bounds. For example, with
					' settings 500 to 5000 and a chosen range of 1000 to 9999, newMin becomes
					' 1000, and newMax stays 5000 because 9999 is not below it.
					index = MyRandom.Next(ranges.Count)
					minValue = CInt(ranges(index).Min)
					If minValue > newMin And minValue < newMax Then newMin = minValue
					maxValue = CInt(ranges(index).Max)
					If maxValue < newMax And maxValue > newMin Then newMax = maxValue

					' One multiplier is used for the whole matched column, so every value in it
					' has the same number of decimal places.
					currentValue = multipliers(MyMath.Utilities.GetRandomCounter100())
					decimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(currentValue)

					For columnNumber As Integer = 0 To columns(columnCounter) - 1
						For c As Integer = 0 To 40
							' The upper bound of Random.Next is exclusive, so the +1 makes newMax
							' itself reachable.
							newValue = MyRandom.Next(newMin, newMax + 1)
							newValue = newValue * currentValue

							If Not IsDuplicate(newValue, values) Then
								values.Add(newValue)
								Exit For
							End If
						Next
					Next
				End If

				' Compares against the columns already stored. For the first column the loop does
				' not run, and duplicateFlag keeps its earlier value.
				For columnNumber As Integer = 0 To columnCounter - 1
					If ValueSets(columnNumber).IsEqual(values) Then
						duplicateFlag = True
						Exit For
					Else
						duplicateFlag = False
					End If
				Next

				If Not duplicateFlag Then
					myValueSet = New OrderingNumbersValueSet
					myValueSet.Copy(values)
					myValueSet.DecimalPlaces = decimalPlaces
					ValueSets.Add(myValueSet)
					Exit For
				Else
					' On the final attempt the repeated column is stored anyway and counted, so
					' every exercise still gets a value set.
					If counter = 1000 Then
						myValueSet = New OrderingNumbersValueSet
						myValueSet.Copy(values)
						myValueSet.DecimalPlaces = decimalPlaces
						ValueSets.Add(myValueSet)

						DuplicateCount += 1
					End If
				End If
			Next
		Next

		' Sets the flag only when duplicates were counted; it is not cleared here when there are
		' none.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' A linear scan using Decimal equality, so the same value with different trailing zeros counts
	''' as a duplicate.
	''' </summary>
	Private Function IsDuplicate(generatedValue As Decimal, generatedValues As TCollection(Of Decimal)) As Boolean
		If generatedValues.Count > 0 Then
			For ptr As Integer = 0 To generatedValues.Count - 1
				If generatedValue = generatedValues(ptr) Then
					Return True
				End If
			Next
		End If

		Return False
	End Function

	''' <summary>
	''' Picks a random column length for each exercise. For example, "4|5|6" gives each column 4, 5
	''' or 6 values. Every element must convert with CInt.
	''' </summary>
	Private Function AcquireNumbers(range As String) As Integer()
		Dim counter As Integer
		Dim elements() As String
		Dim delimiter As Char = "|"c
		elements = range.Split(delimiter)
		Dim numberOfElements As Integer = elements.Length
		Dim index As Integer
		Dim values((NumberOfExercises - 1)) As Integer
		For counter = 0 To values.Length - 1
			index = MyRandom.Next(0, numberOfElements)
			values(counter) = CInt(elements(index))
		Next
		Return values
	End Function

	''' <summary>
	''' Each set needs the current Grouping and Order copied in before it can compute its own
	''' solution.
	''' </summary>
	Private Sub SetSolutions()
		For Each valueSet As OrderingNumbersValueSet In ValueSets
			valueSet.Grouping = Grouping
			valueSet.Order = Order
			valueSet.CalculateSolution()
		Next
	End Sub

	Public Sub CreateExercises()
		Items.Clear()
		For counter As Integer = 0 To ValueSets.Count - 1
			Dim exercise As New OrderingNumbersExercise(ValueSets(counter))
			' ExerciseIndex records the position in ValueSets and is later used by EditItem to
			' update the matching answer-bank entry.
			exercise.ExerciseIndex = counter
			Items.Add(exercise)
		Next
	End Sub

	Public Sub CreateStructure()
		For Each exercise As Exercise In Items
			exercise.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Fonts, colors and numbering are applied to every item first, and dimensions and answer lines
	''' are calculated only in a second pass.
	''' </summary>
	Public Sub RefreshStructure()
		Dim exercise As OrderingNumbersExercise
		For Each exercise In Items
			exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next
		For Each exercise In Items
			exercise.CalculateDimensions()
			exercise.SetAnswerLineOptions(Appearance.AnswerLines)
		Next
	End Sub

	Public Overrides Sub Shuffle()
		Dim newValueSets As New TCollection(Of OrderingNumbersValueSet)
		Dim newItems As New ItemCollection
		' GetScrambledIntegers supplies a reordering of the indexes, and each value set is cloned
		' into its new position.
		Dim tmp As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

		For counter As Integer = 0 To ValueSets.Count - 1
			newValueSets.Add(CType(ValueSets(tmp(counter)).Clone, OrderingNumbersValueSet))
			newItems.Add(CType(Items.Item(tmp(counter)).Clone, Exercise))
		Next

		ValueSets.Clear()
		Items.Clear()

		For Each valueSet As OrderingNumbersValueSet In newValueSets
			ValueSets.Add(CType(valueSet.Clone, OrderingNumbersValueSet))
		Next

		' The items are rebuilt from the reordered sets so that their ExerciseIndex values match
		' the new positions.
		CreateExercises()
		CreateStructure()
	End Sub

	Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' Nesting order: the outer element, then the general properties, then the base class
		' content, then a ValueSets wrapper holding each set. ReadElement expects this same
		' layout.
		writer.WriteStartElement(ElementName, _
								 "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", _
								 "http://www.zallalor.com")

		For Each [set] As OrderingNumbersValueSet In ValueSets
			writer = [set].WriteXml(writer)
		Next

		' The first call closes the ValueSets wrapper and the second closes the outer element.
		writer.WriteEndElement()
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Saves only the settings, without any value sets.
	''' </summary>
	Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function

	Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadElement(iterator)


		' Finds the ValueSets wrapper written by WriteElement. Each child element is one set, read
		' from its own child elements.
		Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", _
																				"http://www.zallalor.com", _
																				True)

		iterator1.MoveNext()
		iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
		If iterator1.Count > 0 Then
			While iterator1.MoveNext()
				Dim [set] As New OrderingNumbersValueSet
				Dim iterator2 As XPathNodeIterator = iterator1.Current.SelectChildren(XPathNodeType.Element)
				[set].ReadXml(iterator2)
				' Loaded sets are appended to whatever ValueSets already holds.
				ValueSets.Add([set])
			End While
		End If
	End Sub

	Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadOptions(iterator)
	End Sub


	Public Overrides Function EditItem(item As Items.Item) As Boolean
		' Exit Function returns False here, as it also does for items of other types.
		If item Is Nothing Then Exit Function

		If item.ItemType = ItemTypeEnumeration.Exercise Then
			Dim exercise As OrderingNumbersExercise = TryCast(item, OrderingNumbersExercise)

			If exercise Is Nothing Then Exit Function

			If exercise.Edit() Then
				' After a successful edit, the answer-bank entry at this exercise's index is
				' replaced with its new formatted solution.
				AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
				Return True
			End If
		End If

		Return False
	End Function


	Public Overrides Function Clone() As Object
		' MemberwiseClone would share the same ValueSets collection, so the copy is given its own
		' cloned collection before the base class finishes cloning.
		Dim xset As OrderingNumbers = DirectCast(MemberwiseClone(), OrderingNumbers)
		xset._valueSets = CType(ValueSets.Clone(), TCollection(Of OrderingNumbersValueSet))
		xset = CType(MyBase.Clone(xset), OrderingNumbers)
		Return xset
	End Function

End Class
