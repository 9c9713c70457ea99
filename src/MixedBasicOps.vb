' Builds mixed worksheets of addition, subtraction, multiplication and division exercises, and
' holds one settings object per operand or limit for each operation. Those settings are shown in a
' property grid, written to and read from XML, and deep-copied by Clone. GenerateNewData deals the
' selected operations round-robin, scrambles their order, counts how many of each are needed, and
' asks one generator per operation for exactly that many pairs. It then refills NumberSet.Groups
' in the scrambled order and counts duplicates across the whole set. CreateExercises has to run
' after the groups exist: it turns each group into an exercise by its operation code 0 to 3, and
' EditItem later uses that exercise's index to update the answer bank.
Imports System.Globalization
Imports System.Text
Imports System.Xml

''' <summary>
''' Settings and generation for a worksheet that mixes the four basic operations in one exercise
''' set.
''' </summary>
Public Class MixedBasicOps
	Inherits BasicOperations

#Region "Class Variables"

	''' <summary>
	''' Flag set of the operations chosen for the set, starting with addition only;
	''' GetSelectedOperationsArray tests it one flag at a time.
	''' </summary>
	Private _operation As MixedBasicOpsEnumerations = MixedBasicOpsEnumerations.Addition

	' Addition properties
	Private _addend1 As BasicAdditionAddend1 = New BasicAdditionAddend1
	Private _addend2 As BasicAdditionAddend2 = New BasicAdditionAddend2
	Private _limitSums As BasicAdditionLimitSums = New BasicAdditionLimitSums

	' Subtraction properties
	Private _minuend As BasicSubtractionMinuend = New BasicSubtractionMinuend
	Private _subtrahend As BasicSubtractionSubtrahend = New BasicSubtractionSubtrahend
	Private _limitDifferences As LimitDifferencesProperties = New LimitDifferencesProperties

	' Multiplication properties
	Private _multiplicand As BasicMultiplicationMultiplicand = New BasicMultiplicationMultiplicand
	Private _multiplier As BasicMultiplicationMultiplier = New BasicMultiplicationMultiplier
	''' <summary>
	''' Multiplication mode; any value other than None makes GenerateNumberPairsMultiplication skip
	''' the multiplicand and multiplier ranges and build pairs with SetRegrouping instead.
	''' </summary>
	Private _regrouping As Enumerations.RegroupingMultiplicationEnumeration

	' Division properties
	Private _divisor As BasicDivisionDivisor = New BasicDivisionDivisor
	Private _quotient As BasicDivisionQuotient = New BasicDivisionQuotient

#End Region ' Class Variables

#Region "Public Properties"

	''' <summary>
	''' Shown with checkbox look and feel in GetProperties, so one value can combine several
	''' operations; each one is detected with a bitwise And against its flag.
	''' </summary>
	<System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")> _
	Public Property Operation() As MixedBasicOpsEnumerations
		Get
			Return Me._operation
		End Get
		Set(ByVal value As MixedBasicOpsEnumerations)
			Me._operation = value
		End Set
	End Property

	' Addition properties
	Public Property Addend1() As BasicAdditionAddend1
		Get
			Return Me._addend1
		End Get
		Set(ByVal value As BasicAdditionAddend1)
			Me._addend1 = value
		End Set
	End Property

	Public Property Addend2() As BasicAdditionAddend2
		Get
			Return Me._addend2
		End Get
		Set(ByVal value As BasicAdditionAddend2)
			Me._addend2 = value
		End Set
	End Property

	Public Property LimitSums() As BasicAdditionLimitSums
		Get
			Return Me._limitSums
		End Get
		Set(ByVal value As BasicAdditionLimitSums)
			Me._limitSums = value
		End Set
	End Property

	' Subtraction properties
	Public Property Minuend() As BasicSubtractionMinuend
		Get
			Return Me._minuend
		End Get
		Set(ByVal value As BasicSubtractionMinuend)
			Me._minuend = value
		End Set
	End Property

	Public Property Subtrahend() As BasicSubtractionSubtrahend
		Get
			Return Me._subtrahend
		End Get
		Set(ByVal value As BasicSubtractionSubtrahend)
			Me._subtrahend = value
		End Set
	End Property

	Public Property LimitDifferences() As LimitDifferencesProperties
		Get
			Return Me._limitDifferences
		End Get
		Set(ByVal value As LimitDifferencesProperties)
			Me._limitDifferences = value
		End Set
	End Property

	' Multiplication properties
	Public Property Multiplicand() As BasicMultiplicationMultiplicand
		Get
			Return Me._multiplicand
		End Get
		Set(ByVal value As BasicMultiplicationMultiplicand)
			Me._multiplicand = value
		End Set
	End Property

	Public Property Multiplier() As BasicMultiplicationMultiplier
		Get
			Return Me._multiplier
		End Get
		Set(ByVal value As BasicMultiplicationMultiplier)
			Me._multiplier = value
		End Set
	End Property

	''' <summary>
	''' Edited as a radio-button group, so exactly one mode is chosen at a time.
	''' </summary>
	<System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Off", "2 x 1", "3 x 1", "4 x 1")> _
	Public Property Regrouping() As Enumerations.RegroupingMultiplicationEnumeration
		Get
			Return Me._regrouping
		End Get
		Set(ByVal value As Enumerations.RegroupingMultiplicationEnumeration)
			Me._regrouping = value
		End Set
	End Property

	' Division properties
	Public Property Divisor() As BasicDivisionDivisor
		Get
			Return Me._divisor
		End Get
		Set(ByVal value As BasicDivisionDivisor)
			Me._divisor = value
		End Set
	End Property

	Public Property Quotient() As BasicDivisionQuotient
		Get
			Return Me._quotient
		End Get
		Set(ByVal value As BasicDivisionQuotient)
			Me._quotient = value
		End Set
	End Property

#End Region ' Public Properties

#Region "Public Methods"

	''' <summary>
	''' Builds the grid in a fixed order: the base's initial properties, then operation choice and
	''' orientation, then one subcategory per operation whose settings objects append their own
	''' rows, and finally the base's final properties. Throws when the grid is Nothing.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim groupProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim subGroupProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		' Get Basic Properties
		groupProp = MyBase.GetInitialProperties(propGrid)

		' Operation
		subGroupProp = propGrid.AppendProperty(groupProp, 2, "Operations", Me, "Operation", "")
		subGroupProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		subGroupProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		' Height is the number of displayed values, so each option gets its own row, for example
		' four rows for the four operations.
		subGroupProp.Property.HeightMultiplier = subGroupProp.Property.Value.GetDisplayedValues.Length
		' Tagged ExerciseSetGenerate, while orientation is tagged ExerciseSetUpdate, so code
		' reading the tag can tell the two kinds of change apart.
		subGroupProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		subGroupProp.Property.Comment = "Select the operations to include in the exercise set. NOTE: If no operations are selected, the activity will default to the addition operation."

		' Orientation
		subGroupProp = propGrid.AppendProperty(groupProp, 3, "Exercise Orientation", Me, "Orientation", "")
		subGroupProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		subGroupProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
		subGroupProp.Property.HeightMultiplier = subGroupProp.Property.Value.GetDisplayedValues.Length
		subGroupProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		subGroupProp.Property.Comment = "Sets the exercise orientation."

		' Addition properties
		subGroupProp = propGrid.AppendSubCategory(groupProp, 1, "Addition")
		Me.Addend1.GetProperties(propGrid, subGroupProp, "Addend 1")
		Me.Addend2.GetProperties(propGrid, subGroupProp, "Addend 2")
		Me.LimitSums.GetProperties(propGrid, subGroupProp, "Limit Sums")

		' Subtraction properties
		subGroupProp = propGrid.AppendSubCategory(groupProp, 1, "Subtraction")
		Me.Minuend.GetProperties(propGrid, subGroupProp, "Minuend")
		Me.Subtrahend.GetProperties(propGrid, subGroupProp, "Subtrahend")
		Me.LimitDifferences.GetProperties(propGrid, subGroupProp, "Limit Differences")

		' Multiplication properties
		subGroupProp = propGrid.AppendSubCategory(groupProp, 1, "Multiplication")
		' The regrouping choice is added above the multiplicand and multiplier rows, because it
		' overrides their ranges when it is not None.
		propEnum = propGrid.AppendProperty(subGroupProp, 3, "No Regrouping", Me, "Regrouping", "")
		propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
		propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
		propEnum.Property.Comment = "Specifies no-regrouping exercises with a single digit multiplier. Will override range settings for multiplicand and multiplier."
		propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		Me.Multiplicand.GetProperties(propGrid, subGroupProp, "Multiplicand")
		Me.Multiplier.GetProperties(propGrid, subGroupProp, "Multiplier")

		' Division properties
		subGroupProp = propGrid.AppendSubCategory(groupProp, 1, "Division")
		Me.Divisor.GetProperties(propGrid, subGroupProp, "Divisor")
		Me.Quotient.GetProperties(propGrid, subGroupProp, "Quotient")

		' Get Final Properties
		MyBase.GetFinalProperties(propGrid)
	End Sub

#End Region ' Public Methods

	''' <summary>
	''' ElementName becomes the name of the outer XML element written by WriteElement; Name and the
	''' instruction text are defaults for a new activity.
	''' </summary>
	Public Sub New()
		Me.ElementName = "MixedBasicOps"
		Me.Name = "Mixed Basic Operations"
		Me.Instructions.Text = "Complete the operations."
	End Sub

	''' <summary>
	''' Replaces NumberSet.Groups with newly generated pairs. The operations are first dealt
	''' round-robin and shuffled, so every selected operation gets a near-equal share in random
	''' positions. Duplicates are counted at the end but are not removed.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim k As Integer
		Dim addCount As Integer
		Dim subCount As Integer
		Dim multCount As Integer
		Dim divCount As Integer
		Dim addIndex As Integer
		Dim subIndex As Integer
		Dim multIndex As Integer
		Dim divIndex As Integer
		Dim additionNumberPairs As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		Dim subtractionNumberPairs As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		Dim multiplicationNumberPairs As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		Dim divisionNumberPairs As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		Dim opList As ArrayList = Me.GetSelectedOperationsArray()
		If opList.Count = 0 Then
			Return
		End If
		Dim opString As String = String.Empty
		Dim tempOpList As New ArrayList()
		' Round-robin deal: k starts at zero and wraps to zero after the last selected operation.
		' With addition and division selected and 5 exercises, this gives addition, division,
		' addition, division, addition.
		For j As Integer = 0 To Me.NumberOfExercises - 1
			opString = CStr(opList(k))
			tempOpList.Add(opString)
			If opList.Count - 1 > k Then
				k += 1
			Else
				k = 0
			End If
		Next j
		Dim opListRandom As New ArrayList()
		' Reorders the dealt list through a scrambled index list of the same length. Positions
		' change but the count of each operation does not, so the example above still has 3
		' additions and 2 divisions.
		Dim intList As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(tempOpList.Count)
		For h As Integer = 0 To tempOpList.Count - 1
			opString = CStr(tempOpList(intList.Item(h)))
			opListRandom.Add(opString)
		Next h
		Dim key As String
		' Tallies each operation in the shuffled list, so every generator is asked for exactly as
		' many pairs as the list will consume.
		For i As Integer = 0 To opListRandom.Count - 1
			key = CStr(opListRandom(i))
			Select Case key
				Case "addition"
					addCount += 1
				Case "subtraction"
					subCount += 1
				Case "multiplication"
					multCount += 1
				Case "division"
					divCount += 1
			End Select
		Next i
		' Every generator is called, even for an operation with a zero count; in that case its
		' loop runs no times and it returns an empty list.
		additionNumberPairs = Me.GenerateNumberPairsAddition(addCount)
		subtractionNumberPairs = Me.GenerateNumberPairsSubtraction(subCount)
		multiplicationNumberPairs = Me.GenerateNumberPairsMultiplication(multCount)
		divisionNumberPairs = Me.GenerateNumberPairsDivision(divCount)
		' Groups are cleared only after all pairs are generated. Each operation's index then walks
		' its own list in step with its tally, so no index runs past that list's end.
		Me.NumberSet.Groups.Clear()
		For l As Integer = 0 To opListRandom.Count - 1
			key = CStr(opListRandom(l))
			Select Case key
				Case "addition"
					Me.NumberSet.Groups.Add(additionNumberPairs(addIndex))
					addIndex += 1
				Case "subtraction"
					Me.NumberSet.Groups.Add(subtractionNumberPairs(subIndex))
					subIndex += 1
				Case "multiplication"
					Me.NumberSet.Groups.Add(multiplicationNumberPairs(multIndex))
					multIndex += 1
				Case "division"
					Me.NumberSet.Groups.Add(divisionNumberPairs(divIndex))
					divIndex += 1
			End Select
		Next l
		' This count spans all operations, so it uses the overload of IsDuplicate that also
		' compares operation codes.
		Me.DuplicateCount = 0
		For y As Integer = 0 To Me.NumberSet.Groups.Count - 1
			If Me.IsDuplicate(Me.NumberSet.Groups.Item(y), y + 1) Then
				Me.DuplicateCount += 1
			End If
		Next y
		' ShowDuplicates is switched on when a duplicate exists; it is not switched off here when
		' none are found.
		If Me.DuplicateCount > 0 Then
			Me.ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Reports whether a group matching myGroup on both values and the operation appears at or
	''' after countStart. Because each caller passes its own position plus one, every pair is seen
	''' once: three identical groups give a DuplicateCount of 2.
	''' </summary>
	Private Function IsDuplicate(ByVal myGroup As MyMath.NumberGroup, ByVal countStart As Integer) As Boolean
		For k As Integer = countStart To Me.NumberSet.Groups.Count - 1
			If myGroup.Numbers.Item(0).GeneratedValue = Me.NumberSet.Groups.Item(k).Numbers.Item(0).GeneratedValue AndAlso myGroup.Numbers.Item(1).GeneratedValue = Me.NumberSet.Groups.Item(k).Numbers.Item(1).GeneratedValue AndAlso myGroup.Operation = Me.NumberSet.Groups.Item(k).Operation Then
				Return True
			End If
		Next k
		Return False
	End Function

	''' <summary>
	''' Makes groupCount addition pairs with operation code 0. Each addend is drawn from its own
	''' range and distribution. When LimitSums.Limit is set, the pair must also have a sum between
	''' the minimum and maximum sum.
	''' </summary>
	Private Function GenerateNumberPairsAddition(ByVal groupCount As Integer) As MyCollections.TCollection(Of MyMath.NumberGroup)
		Dim min As Integer = Me.Addend1.RangeLow
		Dim min2 As Integer = Me.Addend2.RangeLow
		Dim max As Integer = Me.Addend1.RangeHigh
		Dim max2 As Integer = Me.Addend2.RangeHigh
		Dim min3 As Integer
		Dim max3 As Integer
		Dim min4 As Integer
		Dim max4 As Integer
		Dim distribution As Enumerations.DistributionEnumeration = Me.Addend1.Distribution
		Dim distribution2 As Enumerations.DistributionEnumeration = Me.Addend2.Distribution
		Dim minimumSum As Integer = Me.LimitSums.MinimumSum
		Dim maxSum As Integer = Me.LimitSums.MaximumSum
		Dim numberList As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		' The lower bounds are passed through CheckMinValue against their upper bounds before the
		' digit ranges are built from them.
		min = MyMath.NumberSet.CheckMinValue(min, max)
		min2 = MyMath.NumberSet.CheckMinValue(min2, max2)
		minimumSum = MyMath.NumberSet.CheckMinValue(minimumSum, maxSum)
		Dim targetSum As Integer
		Dim ranges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min, max)
		Dim ranges2 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min2, max2)
		For i As Integer = 0 To groupCount - 1
			Dim numberGroup As New MyMath.NumberGroup()
			numberGroup.Operation = 0
			Dim number As New MyMath.Number()
			numberGroup.Numbers.Add(number)
			Dim number2 As New MyMath.Number()
			numberGroup.Numbers.Add(number2)
			Dim j As Integer = 0
			' Up to 51 attempts to avoid repeating a pair already in this list; after the last
			' attempt the pair is kept even if it is a repeat.
			While j <= 50
				If Not Me.LimitSums.Limit Then
					number.GeneratedValue = MyMath.Utilities.GetRandomLong(min, max, distribution, ranges)
					number2.GeneratedValue = MyMath.Utilities.GetRandomLong(min2, max2, distribution2, ranges2)
				Else
					' Caps each addend bound at the maximum sum, so neither addend alone can
					' exceed it. With addend 1 range 5 to 50 and a maximum sum of 20, the range
					' becomes 5 to 20.
					max3 = Me.GetLimitedRangeValue(max, maxSum)
					min3 = Me.GetLimitedRangeValue(min, maxSum)
					max4 = Me.GetLimitedRangeValue(max2, maxSum)
					min4 = Me.GetLimitedRangeValue(min2, maxSum)
					Dim foundPair As Boolean = False
					For k As Integer = 0 To 100
						number.GeneratedValue = MyMath.Utilities.GetRandomLong(min3, max3, distribution, ranges)
						number2.GeneratedValue = MyMath.Utilities.GetRandomLong(min4, max4, distribution2, ranges2)
						' Accepts the first of up to 101 draws whose sum falls inside the limits.
						If (number.GeneratedValue + number2.GeneratedValue <= maxSum) And (number.GeneratedValue + number2.GeneratedValue >= minimumSum) Then
							foundPair = True
							Exit For
						End If
					Next k
					' Fallback when no draw fit: a target sum is picked inside the limits and
					' split at random. For example, with limits 10 to 20, a target of 14 and a
					' first addend of 6 give a second addend of 8; the addend ranges are not
					' applied here.
					If Not foundPair Then
						targetSum = MyRandom.[Next](minimumSum, maxSum + 1)
						number.GeneratedValue = MyRandom.[Next](targetSum + 1)
						number2.GeneratedValue = targetSum - number.GeneratedValue
					End If
				End If
				If Not Me.IsDuplicate(numberGroup, numberList) Then
					Exit While
				End If
				j += 1
			End While
			numberList.Add(numberGroup)
		Next i
		Return numberList
	End Function

	''' <summary>
	''' Makes groupCount subtraction pairs with operation code 1, where the first number is the
	''' minuend and the second is the subtrahend. The subtrahend is bounded by the minuend. When
	''' LimitDifferences.Limit is set, the difference must also lie between the minimum and maximum
	''' difference.
	''' </summary>
	Private Function GenerateNumberPairsSubtraction(ByVal groupCount As Integer) As MyCollections.TCollection(Of MyMath.NumberGroup)
		Dim min As Integer = Me.Minuend.RangeLow
		Dim min2 As Integer = Me.Subtrahend.RangeLow
		Dim max As Integer = Me.Minuend.RangeHigh
		Dim max2 As Integer = Me.Subtrahend.RangeHigh
		Dim min3 As Integer
		Dim max3 As Integer
		Dim distribution As Enumerations.DistributionEnumeration = Me.Minuend.Distribution
		Dim distribution2 As Enumerations.DistributionEnumeration = Me.Subtrahend.Distribution
		Dim minimumDifference As Integer = Me.LimitDifferences.MinimumDifference
		Dim maximumDifference As Integer = Me.LimitDifferences.MaximumDifference
		Dim difference As Integer
		Dim numberList As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		min = MyMath.NumberSet.CheckMinValue(min, max)
		min2 = MyMath.NumberSet.CheckMinValue(min2, max2)
		minimumDifference = MyMath.NumberSet.CheckMinValue(minimumDifference, maximumDifference)
		' Raises the minuend's low bound to the subtrahend's low bound. For example, a minuend
		' range of 0 to 20 with a subtrahend range of 5 to 9 becomes 5 to 20.
		If min < min2 Then
			min = min2
		End If
		Dim ranges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min, max)
		Dim ranges2 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min2, max2)
		For i As Integer = 0 To groupCount - 1
			Dim numberGroup As New MyMath.NumberGroup()
			numberGroup.Operation = 1
			Dim number As New MyMath.Number()
			numberGroup.Numbers.Add(number)
			Dim number2 As New MyMath.Number()
			numberGroup.Numbers.Add(number2)
			Dim j As Integer = 0
			While j <= 50
				If Not Me.LimitDifferences.Limit Then
					number.GeneratedValue = MyMath.Utilities.GetRandomLong(min, max, distribution, ranges)
					' If the subtrahend range reaches above the drawn minuend, its top is cut to
					' the minuend. With a range of 0 to 9 and a minuend of 6, the subtrahend is
					' drawn from 0 to 6.
					If max2 > number.GeneratedValue Then
						max3 = CInt(number.GeneratedValue)
						min3 = MyMath.NumberSet.CheckMinValue(min2, max3)
					Else
						min3 = min2
						max3 = max2
					End If
					number2.GeneratedValue = MyMath.Utilities.GetRandomLong(min3, max3, distribution2, ranges2)
				Else
					' Limited branch: up to 101 tries to find a pair whose difference lies within
					' the limits. If none succeeds, the last pair drawn is kept.
					Dim k As Integer = 0
					While k <= 100
						Dim n As Integer = 0
						' Redraws the minuend, up to 51 times, until it exceeds the minimum
						' difference, so a subtrahend of at least zero can still meet that
						' minimum.
						While n <= 50
							number.GeneratedValue = MyMath.Utilities.GetRandomLong(min, max, distribution, ranges)
							If number.GeneratedValue > minimumDifference Then
								Exit While
							End If
							n += 1
						End While
						' When the subtrahend range fits under the minuend, its low end is raised
						' instead. With a minuend of 15 and a subtrahend maximum of 9, it is drawn
						' from 6 to 9, which keeps the difference at 9 or less.
						If max2 > number.GeneratedValue Then
							max3 = CInt(number.GeneratedValue)
							min3 = MyMath.NumberSet.CheckMinValue(min2, max3)
						Else
							min3 = CInt((number.GeneratedValue - max2))
							max3 = max2
						End If
						' Narrows the subtrahend range so the difference cannot exceed the
						' maximum. In the same example with a maximum difference of 5, 15 minus 6
						' is 9, which is over 5, so the range becomes 10 to 15.
						If (number.GeneratedValue - min3) > maximumDifference Then
							min3 = CInt((number.GeneratedValue - maximumDifference))
							max3 = CInt(number.GeneratedValue)
						End If
						number2.GeneratedValue = MyMath.Utilities.GetRandomLong(min3, max3, distribution2, ranges2)
						difference = CInt((number.GeneratedValue - number2.GeneratedValue))
						If (difference <= maximumDifference) AndAlso (difference >= minimumDifference) Then
							Exit While
						End If
						k += 1
					End While
				End If
				If Not Me.IsDuplicate(numberGroup, numberList) Then
					Exit While
				End If
				j += 1
			End While
			numberList.Add(numberGroup)
		Next i
		Return numberList
	End Function

	''' <summary>
	''' Makes groupCount multiplication pairs with operation code 2. Pairs come either from the
	''' multiplicand and multiplier ranges or, in a regrouping mode, from SetRegrouping.
	''' </summary>
	Private Function GenerateNumberPairsMultiplication(ByVal groupCount As Integer) As MyCollections.TCollection(Of MyMath.NumberGroup)
		Dim min As Integer = Me.Multiplicand.RangeLow
		Dim min2 As Integer = Me.Multiplier.RangeLow
		Dim max As Integer = Me.Multiplicand.RangeHigh
		Dim max2 As Integer = Me.Multiplier.RangeHigh
		Dim distribution As Enumerations.DistributionEnumeration = Me.Multiplicand.Distribution
		Dim distribution2 As Enumerations.DistributionEnumeration = Me.Multiplier.Distribution
		Dim numberList As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		min = MyMath.NumberSet.CheckMinValue(min, max)
		min2 = MyMath.NumberSet.CheckMinValue(min2, max2)
		Dim ranges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min, max)
		Dim ranges2 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min2, max2)
		For i As Integer = 0 To groupCount - 1
			Dim numberGroup As New MyMath.NumberGroup()
			numberGroup.Operation = 2
			Dim number As New MyMath.Number()
			numberGroup.Numbers.Add(number)
			Dim number2 As New MyMath.Number()
			numberGroup.Numbers.Add(number2)
			Dim j As Integer = 0
			While j <= 50
				If Me.Regrouping = Enumerations.RegroupingMultiplicationEnumeration.None Then
					number.GeneratedValue = MyMath.Utilities.GetRandomLong(min, max, distribution, ranges)
					number2.GeneratedValue = MyMath.Utilities.GetRandomLong(min2, max2, distribution2, ranges2)
				Else
					' SetRegrouping takes both values ByRef; when properties are passed ByRef,
					' Visual Basic copies the results back into the properties.
					Me.SetRegrouping(number.GeneratedValue, number2.GeneratedValue)
				End If
				If Not Me.IsDuplicate(numberGroup, numberList) Then
					Exit While
				End If
				j += 1
			End While
			numberList.Add(numberGroup)
		Next i
		Return numberList
	End Function

	''' <summary>
	''' Makes groupCount division pairs with operation code 3. The first number is the divisor, and
	''' the second is the divisor times a drawn quotient, so every dividend divides evenly.
	''' </summary>
	Private Function GenerateNumberPairsDivision(ByVal groupCount As Integer) As MyCollections.TCollection(Of MyMath.NumberGroup)
		Dim min As Integer = Me.Divisor.RangeLow
		Dim min2 As Integer = Me.Quotient.RangeLow
		Dim max As Integer = Me.Divisor.RangeHigh
		Dim max2 As Integer = Me.Quotient.RangeHigh
		Dim distribution As Enumerations.DistributionEnumeration = Me.Divisor.Distribution
		Dim distribution2 As Enumerations.DistributionEnumeration = Me.Quotient.Distribution
		Dim numberList As New MyCollections.TCollection(Of MyMath.NumberGroup)()
		min = MyMath.NumberSet.CheckMinValue(min, max)
		min2 = MyMath.NumberSet.CheckMinValue(min2, max2)
		Dim quotientValue As Integer
		Dim ranges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min, max)
		Dim ranges2 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(min2, max2)
		For i As Integer = 0 To groupCount - 1
			Dim numberGroup As New MyMath.NumberGroup()
			numberGroup.Operation = 3
			Dim number As New MyMath.Number()
			numberGroup.Numbers.Add(number)
			Dim number2 As New MyMath.Number()
			numberGroup.Numbers.Add(number2)
			Dim j As Integer = 0
			While j <= 50
				number.GeneratedValue = MyMath.Utilities.GetRandomLong(min, max, distribution, ranges)
				quotientValue = CInt(MyMath.Utilities.GetRandomLong(min2, max2, distribution2, ranges2))
				' For example, a divisor of 7 and a quotient of 4 store 7 and 28. The quotient
				' itself is not stored in the group.
				number2.GeneratedValue = number.GeneratedValue * quotientValue
				If Not Me.IsDuplicate(numberGroup, numberList) Then
					Exit While
				End If
				j += 1
			End While
			numberList.Add(numberGroup)
		Next i
		Return numberList
	End Function

	''' <summary>
	''' Reports whether any group in the list has the same first and second values as myGroup.
	''' Operation codes are not compared; each generator uses it only on its own list.
	''' </summary>
	Private Function IsDuplicate(ByVal myGroup As MyMath.NumberGroup, ByVal myGroups As MyCollections.TCollection(Of MyMath.NumberGroup)) As Boolean
		For i As Integer = 0 To myGroups.Count - 1
			If myGroup.Numbers.Item(0).GeneratedValue = myGroups.Item(i).Numbers.Item(0).GeneratedValue AndAlso myGroup.Numbers.Item(1).GeneratedValue = myGroups.Item(i).Numbers.Item(1).GeneratedValue Then
				Return True
			End If
		Next i
		Return False
	End Function

	''' <summary>
	''' Returns the smaller of the two values; for example, 50 with a limit of 20 gives 20, and 8
	''' with a limit of 20 gives 8.
	''' </summary>
	Private Shared Function GetLimitedRangeValue(ByVal currentValue As Integer, ByVal limitedValue As Integer) As Integer
		If currentValue > limitedValue Then
			Return limitedValue
		End If
		Return currentValue
	End Function

	''' <summary>
	''' Builds a multiplicand with 2, 3 or 4 digits and a single-digit multiplier whose digit
	''' products never exceed 9, so no digit produces a carry.
	''' </summary>
	Private Sub SetRegrouping(ByRef firstNumber As Long, ByRef secondNumber As Long)
		Dim generatedValue As Integer
		' Draws a multiplier from 1 to 5. A 1 is redrawn once and then a 5 is redrawn once, which
		' makes both less likely, though either can still result.
		Dim nonRegroupingValue As Integer = MyRandom.[Next](1, 6)
		If nonRegroupingValue = 1 Then
			nonRegroupingValue = MyRandom.[Next](1, 6)
		End If
		If nonRegroupingValue = 5 Then
			nonRegroupingValue = MyRandom.[Next](1, 6)
		End If
		' Largest digit allowed: 9 divided by the multiplier using integer division. A multiplier
		' of 2 allows digits up to 4, 3 up to 3, 4 up to 2, 5 up to 1, and 1 up to 9.
		Dim maxRegroupingValue As Integer = 9 \ nonRegroupingValue
		Dim numberOfDigits As Integer = 0
		Select Case Me.Regrouping
			Case Enumerations.RegroupingMultiplicationEnumeration.TwoByOne
				numberOfDigits = 2
			Case Enumerations.RegroupingMultiplicationEnumeration.ThreeByOne
				numberOfDigits = 3
			Case Enumerations.RegroupingMultiplicationEnumeration.FourByOne
				numberOfDigits = 4
		End Select
		Dim generatedDigit As Integer
		Dim numberString As New StringBuilder()
		For i As Integer = 0 To numberOfDigits - 1
			' Each digit is drawn from 0 to the allowed maximum. The leading digit is redrawn
			' until it is nonzero, so the number keeps its full digit count.
			generatedDigit = MyRandom.[Next](maxRegroupingValue + 1)
			If i = 0 Then
				While generatedDigit = 0
					generatedDigit = MyRandom.[Next](maxRegroupingValue + 1)
				End While
			End If
			numberString.Append(generatedDigit)
		Next i
		' For example, three digits with a multiplier of 3 might give 213, and 213 times 3 is 639.
		generatedValue = CInt(numberString.ToString())
		firstNumber = generatedValue
		secondNumber = nonRegroupingValue
	End Sub

	''' <summary>
	''' Returns the selected operations as lowercase names in a fixed order: addition, subtraction,
	''' multiplication, division. GenerateNewData's Select Case matches these exact strings.
	''' </summary>
	Private Function GetSelectedOperationsArray() As ArrayList
		Dim list As New ArrayList()
		If (Me.Operation And MixedBasicOpsEnumerations.Addition) = MixedBasicOpsEnumerations.Addition Then
			list.Add("addition")
		End If
		If (Me.Operation And MixedBasicOpsEnumerations.Subtraction) = MixedBasicOpsEnumerations.Subtraction Then
			list.Add("subtraction")
		End If
		If (Me.Operation And MixedBasicOpsEnumerations.Multiplication) = MixedBasicOpsEnumerations.Multiplication Then
			list.Add("multiplication")
		End If
		If (Me.Operation And MixedBasicOpsEnumerations.Division) = MixedBasicOpsEnumerations.Division Then
			list.Add("division")
		End If
		' Falls back to addition when no flag is set, as the grid comment for Operation promises.
		If list.Count = 0 Then
			list.Add("addition")
		End If
		Return list
	End Function

	''' <summary>
	''' Rebuilds Items from NumberSet.Groups, one exercise per group, choosing the exercise type by
	''' operation code: 0 addition, 1 subtraction, 2 multiplication, 3 division.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Dim i As Integer
		Dim exercise As BasicOperationsExercise = Nothing

		MyBase.Items.Clear()

		For i = 0 To NumberSet.Groups.Count - 1
			Select Case NumberSet.Groups(i).Operation
				Case 0
					exercise = New BasicAdditionExercise(NumberSet.Groups(i))
				Case 1
					exercise = New BasicSubtractionExercise(NumberSet.Groups(i))
				Case 2
					exercise = New BasicMultiplicationExercise(NumberSet.Groups(i))
				Case 3
					exercise = New BasicDivisionExercise(NumberSet.Groups(i))
			End Select
			' The solution is calculated before the exercise is added. ExerciseIndex matches the
			' group's position, and EditItem relies on it to find the answer-bank entry.
			exercise.CalculateSolution()
			exercise.ExerciseIndex = i
			MyBase.Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' Writes the outer element, then the class's own properties and each settings object under its
	''' own name, then the base's data, then an Exercises element with one child per item.
	''' ReadElement looks up the same names.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

		' Write Internal Attributes
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
		XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
		XmlUtilities.WriteProperties(writer, Me.LimitSums, "LimitSums")
		XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
		XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")
		XmlUtilities.WriteProperties(writer, Me.LimitDifferences, "LimitDifferences")
		XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
		XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")
		XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
		XmlUtilities.WriteProperties(writer, Me.Quotient, "Quotient")

		' NumberSet, Orientation, Instructions, Items
		writer = MyBase.WriteElement(writer)

		' Write Exercises Node
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		' Each exercise writes its own XML inside Exercises. That element is closed before the
		' outer one, so the nesting stays balanced.
		For Each exercise As BasicOperationsExercise In MyBase.Items
			writer = exercise.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Writes the same settings as WriteElement but no Exercises node, so only the options are
	''' saved, not the generated exercises.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		' Write Internal Attributes
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
		XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
		XmlUtilities.WriteProperties(writer, Me.LimitSums, "LimitSums")
		XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
		XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")
		XmlUtilities.WriteProperties(writer, Me.LimitDifferences, "LimitDifferences")
		XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
		XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")
		XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
		XmlUtilities.WriteProperties(writer, Me.Quotient, "Quotient")

		' NumberSet, Orientation, Instructions, Items
		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

	''' <summary>
	''' Restores the settings and base data, then rebuilds number groups from the Exercises node.
	''' Each exercise child element becomes one NumberGroup, and each of its child elements becomes
	''' one Number. Does nothing when the iterator is Nothing.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
		Dim myIter As XPath.XPathNodeIterator
		Dim iterChild As XPath.XPathNodeIterator
		Dim numberGroup As MyMath.NumberGroup
		Dim number As MyMath.Number

		If iterator Is Nothing Then
			Exit Sub
		End If

		' Read Internal Attributes
		XmlUtilities.ReadProperties(iterator, Me, "General")
		XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
		XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
		XmlUtilities.ReadProperties(iterator, Me.LimitSums, "LimitSums", "LimitSumsProperties")
		XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend")
		XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend")
		XmlUtilities.ReadProperties(iterator, Me.LimitDifferences, "LimitDifferences")
		XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand")
		XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier")
		XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor")
		XmlUtilities.ReadProperties(iterator, Me.Quotient, "Quotient")

		' NumberSet, Orientation, Instructions
		MyBase.ReadElement(iterator)

		' Exercises
		myIter = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
		' Moves onto the Exercises element so its child elements can be listed.
		myIter.MoveNext()
		myIter = myIter.Current.SelectChildren(XPath.XPathNodeType.Element)
		If myIter.Count > 0 Then
			While myIter.MoveNext()
				numberGroup = New MyMath.NumberGroup()

				' NumberGroup
				iterChild = myIter.Current.SelectChildren(XPath.XPathNodeType.Element)
				While iterChild.MoveNext()
					number = New MyMath.Number()

					' Generated Value
					iterChild.Current.MoveToFirstAttribute()
					' Attributes are read by position, not by name: the first is the generated
					' value, the second the decimal places and the third the operation. Changing
					' the attribute order would misread them.
					number.GeneratedValue = Long.Parse(iterChild.Current.Value, CultureInfo.InvariantCulture)

					' Decimal Places
					iterChild.Current.MoveToNextAttribute()
					number.DecimalPlaces = Integer.Parse(iterChild.Current.Value, CultureInfo.InvariantCulture)

					' Operation
					iterChild.Current.MoveToNextAttribute()
					' The operation is set again for every number; when the numbers disagree, the
					' last one's value stands.
					numberGroup.Operation = Integer.Parse(iterChild.Current.Value)

					numberGroup.Numbers.Add(number)
					' Returns from the attribute to its element, so the next MoveNext advances to
					' the next sibling number.
					iterChild.Current.MoveToParent()
				End While
				' Rebuilt groups are appended to NumberSet.Groups after what the base read has put
				' there.
				MyBase.NumberSet.Groups.Add(numberGroup)
			End While
		End If
	End Sub

	''' <summary>
	''' Mirrors WriteOptions: restores the settings and base options without touching exercises.
	''' Does nothing when the iterator is Nothing.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
		If iterator IsNot Nothing Then
			' Read Internal Attributes
			XmlUtilities.ReadProperties(iterator, Me, "General")
			XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1")
			XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2")
			XmlUtilities.ReadProperties(iterator, Me.LimitSums, "LimitSums")
			XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend")
			XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend")
			XmlUtilities.ReadProperties(iterator, Me.LimitDifferences, "LimitDifferences")
			XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand")
			XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier")
			XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor")
			XmlUtilities.ReadProperties(iterator, Me.Quotient, "Quotient")

			' NumberSet, Orientation, Instructions
			MyBase.ReadOptions(iterator)
		End If
	End Sub

	''' <summary>
	''' Opens an exercise item for editing. Returns True only when the item is an exercise and the
	''' edit is confirmed, in which case its new formatted solution replaces the answer-bank entry
	''' at its ExerciseIndex.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		Dim exercise As BasicOperationsExercise
		If item IsNot Nothing Then
			If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
				exercise = TryCast(item, BasicOperationsExercise)
				If exercise IsNot Nothing Then
					If exercise.Edit() = True Then
						Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
						Return True
					End If
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' MemberwiseClone copies only references, so NumberSet and every settings object are replaced
	''' with their own clones. Otherwise the copy and the original would share and change the same
	''' objects.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim copy As MixedBasicOps

		copy = CType(Me.MemberwiseClone(), MixedBasicOps)
		copy.NumberSet = CType(Me.NumberSet.Clone(), MyMath.NumberSet)
		' Copy Addition stuff
		copy.Addend1 = CType(Me.Addend1.Clone(), BasicAdditionAddend1)
		copy.Addend2 = CType(Me.Addend2.Clone(), BasicAdditionAddend2)
		copy.LimitSums = CType(Me.LimitSums.Clone(), BasicAdditionLimitSums)

		' Copy Subtraction stuff
		copy.Minuend = CType(Me.Minuend.Clone(), BasicSubtractionMinuend)
		copy.Subtrahend = CType(Me.Subtrahend.Clone(), BasicSubtractionSubtrahend)
		copy.LimitDifferences = CType(Me.LimitDifferences.Clone(), LimitDifferencesProperties)

		' Copy Multiplication Stuff
		copy.Multiplicand = CType(Me.Multiplicand.Clone(), BasicMultiplicationMultiplicand)
		copy.Multiplier = CType(Me.Multiplier.Clone(), BasicMultiplicationMultiplier)

		' Copy Division Stuff
		copy.Divisor = CType(Me.Divisor.Clone(), BasicDivisionDivisor)
		copy.Quotient = CType(Me.Quotient.Clone(), BasicDivisionQuotient)

		' The base class's Clone overload then finishes the copy of base-class state.
		copy = CType(Me.Clone(copy), MixedBasicOps)
		Return copy
	End Function

End Class
