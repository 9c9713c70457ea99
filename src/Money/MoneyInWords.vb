' Builds a worksheet exercise set in which currency amounts are written in words, or words are
' turned back into standard form. Random amounts are drawn into value sets. SetSolutions then
' copies the current task, currency and conjunction settings into each value set and has it
' compute its answer. Exercises are built from the value sets and laid out for the column width.
' The value sets and settings are saved to XML and read back. After a read, SetupAfterOpen
' rebuilds the solutions and exercises without drawing new amounts.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters

Namespace Money


Public Class MoneyInWords
	Inherits ExerciseSet

	''' <summary>
	''' Holds one value set per exercise. GenerateNewData fills it, and ReadElement appends to it.
	''' CreateExercises and WriteElement read it in order, so an exercise's position matches its
	''' value set's position.
	''' </summary>
	Private _valueSets As New TCollection(Of MoneyInWordsValueSet)
	Private _exercisesPerRow As String = "Auto"
	Private _task As MoneyInWordsTaskEnumeration = MoneyInWordsTaskEnumeration.StandardToWords
	Private _currency As MoneyInWordsCurrencyEnumeration = MoneyInWordsCurrencyEnumeration.Dollar
	''' <summary>
	''' The range is in hundredths of the currency unit, because GenerateNewData multiplies each
	''' draw by 0.01. The defaults of 10 and 9999 give amounts from 0.10 to 99.99.
	''' </summary>
	Private _rangeHigh As Long = 9999
	Private _rangeLow As Long = 10
	Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
	''' <summary>
	''' SetSolutions copies this flag and ConjunctionDecimals into each value set; it has no other
	''' effect here.
	''' </summary>
	Private _conjunctionHundreds As Boolean
	Private _conjunctionDecimals As Boolean

	Public ReadOnly Property ValueSets() As TCollection(Of MoneyInWordsValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	<Browsable(True), TypeConverter(GetType(ConverterQuestionsPerRowLimited2))>
	Public Overrides Property ExercisesPerRow() As String
		Get
			Return _exercisesPerRow
		End Get
		Set
			_exercisesPerRow = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"Standard to Words", "Words to Standard"})>
	Public Property Task() As MoneyInWordsTaskEnumeration
		Get
			Return _task
		End Get
		Set
			_task = value
		End Set
	End Property

	<Browsable(True),
	PropertyValueDisplayedAs(New String() {"Dollar", "Pound", "Euro (preceding)", "Euro (trailing)", "System Default"})>
	Public Property Currency() As MoneyInWordsCurrencyEnumeration
		Get
			Return _currency
		End Get
		Set
			_currency = value
		End Set
	End Property

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)>
	Public Property RangeHigh() As Long
		Get
			Return _rangeHigh
		End Get
		Set
			_rangeHigh = value
		End Set
	End Property

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)>
	Public Property RangeLow() As Long
		Get
			Return _rangeLow
		End Get
		Set
			_rangeLow = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
	Public Property Distribution() As DistributionEnumeration
		Get
			Return _distribution
		End Get
		Set
			_distribution = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
	Public Property ConjunctionHundreds() As Boolean
		Get
			Return _conjunctionHundreds
		End Get
		Set
			_conjunctionHundreds = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
	Public Property ConjunctionDecimals() As Boolean
		Get
			Return _conjunctionDecimals
		End Get
		Set
			_conjunctionDecimals = value
		End Set
	End Property

	''' <summary>
	''' Adds the settings below to the grid. Each tag matches the override a setting affects: range
	''' and distribution feed GenerateNewData and are tagged for generation. Task, currency and the
	''' conjunction flags are read only by SetSolutions and are tagged for update.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim propList As PropertyEnumerator = Nothing
		Dim T As PropertyEnumerator = Nothing

		propList = GetInitialProperties(propGrid)

		T = propGrid.AppendProperty(propList, 3, "Task", Me, "Task", "")
		T.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		T.Property.Value.Look = New PropertyRadioButtonLook()
		' Gives each radio option its own row: two rows for Task and five for Currency, following
		' the displayed-value arrays in the attributes.
		T.Property.HeightMultiplier = T.Property.Value.GetDisplayedValues().Length
		T.Property.Comment = "Sets the task for this activity."
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

		T = propGrid.AppendProperty(propList, 3, "Currency", Me, "Currency", "")
		T.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		T.Property.Value.Look = New PropertyRadioButtonLook()
		T.Property.HeightMultiplier = T.Property.Value.GetDisplayedValues().Length
		T.Property.Comment = "Sets the currency type."
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

		' Restates the validator bounds on RangeHigh and RangeLow, formatted with the current
		' culture's group separators, for display in the row comments.
		Dim validRange As String = (1).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " &
								   (9999999999999L).ToString("N0", Globalization.CultureInfo.CurrentCulture)

		T = propGrid.AppendProperty(propList, 1, "Range High", Me, "RangeHigh", "")
		T.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		T = propGrid.AppendProperty(propList, 1, "Range Low", Me, "RangeLow", "")
		T.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		T = propGrid.AppendProperty(propList, 3, "Distribution", Me, "Distribution", "")
		T.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		T.Property.Value.Look = New PropertyRadioButtonLook()
		T.Property.HeightMultiplier = T.Property.Value.GetDisplayedValues().Length
		T.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' conjunction 
		T = propGrid.AppendProperty(propList, 2, "Conjunction - Hundreds and Tens", Me, "ConjunctionHundreds", "")
		T.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		T.Property.Value.Look = New PropertyCheckboxLook()
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		T.Property.Comment = "Determines whether a conjunction is used between hundreds and tens."

		T = propGrid.AppendProperty(propList, 2, "Conjunction - Integers and Decimals", Me, "ConjunctionDecimals", "")
		T.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		T.Property.Value.Look = New PropertyCheckboxLook()
		T.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		T.Property.Comment = "Determines whether a conjunction is used between integer values and decimal values."

		GetFinalProperties(propGrid)
	End Sub

	Sub New()
		ElementName = "Money.MoneyInWords"
		Name = "Money in Words"
		Instructions.Text = "Express the currency values in words."
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' The order matters. Solutions need the new value sets, exercises wrap the value sets, and the
	''' structure is built on those exercises before the base class runs.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		SetSolutions()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Uses the value sets already loaded by ReadElement, so the amounts are kept. Solutions and
	''' exercises are rebuilt, since the display objects are not stored.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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
	''' Keeps the existing amounts and only reapplies the task, currency and conjunction settings to
	''' their solutions.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		SetSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Redraws every amount, trying to keep them distinct. A draw of 1234, for example, becomes
	''' 12.34.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim lowValue As Long = RangeLow
		Dim highValue As Long = RangeHigh

		lowValue = Utilities.CheckMinValue(lowValue, highValue)

		' Utilities builds the digit ranges between the adjusted low and high values.
		' GetRandomLong then draws from them according to Distribution.
		Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(lowValue, highValue)
		Dim itemValue As Decimal

		Dim valueSet As MoneyInWordsValueSet
		Dim attemptCount As Integer
		Dim isDuplicate As Boolean

		ValueSets.Clear()
		DuplicateCount = 0

		For i As Integer = 0 To NumberOfExercises - 1
			attemptCount = 0
			' Allows at most 1001 draws per exercise. If the draw made with attemptCount at 1000
			' is still a duplicate, it is kept anyway and counted. The loop ends once attemptCount
			' passes 1000.
			Do
				itemValue = Utilities.GetRandomLong(lowValue, highValue, Distribution, ranges)
				itemValue *= 0.01

				' Compares the draw with every amount accepted so far. For the first exercise this
				' loop does not run, and isDuplicate stays at its initial False.
				For j As Integer = 0 To i - 1
					If itemValue = ValueSets.Item(j).Number Then
						isDuplicate = True
						Exit For
					Else
						isDuplicate = False
					End If
				Next

				If Not isDuplicate Then
					valueSet = New MoneyInWordsValueSet
					valueSet.Number = itemValue
					ValueSets.Add(valueSet)
					Exit Do
				Else
					If attemptCount = 1000 Then
						valueSet = New MoneyInWordsValueSet
						valueSet.Number = itemValue
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If
				attemptCount += 1
			Loop While attemptCount <= 1000
		Next
		' ShowDuplicates is only set here, never cleared.
		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Pushes the set-level settings into every value set before CalculateSolution, so each
	''' solution reflects the current options. The value set receives the task as its integer value.
	''' </summary>
	Private Sub SetSolutions()
		Dim currentValueSet As MoneyInWordsValueSet

		For Each currentValueSet In ValueSets
			currentValueSet.Task = CInt(Task)
			currentValueSet.Currency = Currency
			currentValueSet.ConjunctionHundreds = ConjunctionHundreds
			currentValueSet.ConjunctionDecimals = ConjunctionDecimals
			currentValueSet.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Discards all items and creates one exercise per value set. ExerciseIndex records the
	''' position, which EditItem later uses to update the answer bank.
	''' </summary>
	Public Sub CreateExercises()
		Dim i As Integer
		Dim newExercise As MoneyInWordsExercise

		Items.Clear()

		For i = 0 To ValueSets.Count - 1
			newExercise = New MoneyInWordsExercise(ValueSets.Item(i))
			newExercise.ExerciseIndex = i
			Me.Items.Add(newExercise)
		Next
	End Sub

	Public Sub CreateStructure()
		Dim Q As Exercise

		For Each Q In Items
			Q.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Applies fonts and colours to every exercise first, then measures them in a second pass so
	''' each measurement sees the updated formatting.
	''' </summary>
	Public Sub RefreshStructure()
		Dim Q As MoneyInWordsExercise

		For Each Q In Items
			Q.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			Q.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next

		For Each Q In Items
			Q.CalculateDimensions()
		Next
	End Sub

	''' <summary>
	''' Finds the widest number label across all items and subtracts it and a 4-unit gap from the
	''' column width, plus 8 more when there are several columns. For example, width 300 with label
	''' 20 gives 276 for one column and 268 for two. The results then drive the re-measurement, line
	''' expansion and answer lines.
	''' </summary>
	Public Overrides Sub AdjustQuestionsToFitColumnWidth(columnWidth As Integer, numberOfItemColumns As Integer)
		Dim Q As MoneyInWordsExercise
		Dim selectedQuestionWidth As Integer
		Dim labelWidth As Integer

		For Each Q In Items
			If Q.AcquireNumberLabelWidth() > labelWidth Then
				labelWidth = Q.AcquireNumberLabelWidth()
			End If
		Next

		If numberOfItemColumns > 1 Then
			selectedQuestionWidth = columnWidth - labelWidth - 4 - 8
		Else
			selectedQuestionWidth = columnWidth - labelWidth - 4
		End If

		For Each Q In Items
			Q.ReCalculateDimensions(selectedQuestionWidth)
		Next

		For Each Q In Items
			Q.CreateExpandedLines()
		Next

		SetAnswerLines()
	End Sub

	''' <summary>
	''' Uses the widest answer label and the widest number label across all items for every
	''' exercise, so labels and answer lines line up down the column.
	''' </summary>
	Public Sub SetAnswerLines()
		Dim currentExercise As MoneyInWordsExercise
		Dim aLabelWidth As Integer
		Dim aLineWidth As Integer

		For Each currentExercise In Items
			aLabelWidth = currentExercise.AcquireAnswerLabelWidth()
			If aLabelWidth > aLineWidth Then
				aLineWidth = aLabelWidth
			End If
		Next

		Dim nLabelWidth As Integer
		Dim nWidth As Integer

		For Each currentExercise In Items
			nLabelWidth = currentExercise.AcquireNumberLabelWidth()
			If nLabelWidth > nWidth Then
				nWidth = nLabelWidth
			End If
		Next

		For Each currentExercise In Items
			currentExercise.NumberLabelWidth = nWidth
			currentExercise.AnswerLineWidth = aLineWidth
			currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
		Next
	End Sub

	''' <summary>
	''' Reorders the value sets by the index list from GetScrambledIntegers. It then rebuilds the
	''' exercises from them, so each ExerciseIndex matches the new order.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim shuffledSets As New TCollection(Of MoneyInWordsValueSet)
		Dim shuffledExercises As New ItemCollection

		Dim intArray As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

		For i As Integer = 0 To ValueSets.Count - 1
			shuffledSets.Add(DirectCast(ValueSets.Item(intArray.Item(i)).Clone(), MoneyInWordsValueSet))
			shuffledExercises.Add(CType(Items.Item(intArray.Item(i)).Clone(), Exercise))
		Next

		ValueSets.Clear()
		Items.Clear()

		For Each valueSet As MoneyInWordsValueSet In shuffledSets
			ValueSets.Add(DirectCast(valueSet.Clone(), MoneyInWordsValueSet))
		Next
		CreateExercises()
		CreateStructure()
	End Sub

	''' <summary>
	''' Writes the General properties, then the base-class content, then a ValueSets element holding
	''' each value set in order. ReadElement relies on this layout when it looks up ValueSets.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		Dim xmlNamespace As String = "http://www.zallalor.com"

		writer.WriteStartElement(ElementName, xmlNamespace)

		'Write the properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'Write the base media piece properties
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", xmlNamespace)
		For Each valueSet As MoneyInWordsValueSet In ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Writes only the settings, with no value sets, so the options can be stored without the
	''' generated amounts.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

	''' <summary>
	''' A null iterator is ignored. The settings and base content are read first, then the first
	''' ValueSets descendant is located and each child element becomes a value set built from its
	''' own children. Value sets are added to whatever the collection already holds.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then
			Exit Sub
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadElement(iterator)


		Dim innerIterator As XPathNodeIterator
		Dim valueSet As MoneyInWordsValueSet

		'Read the value sets
		innerIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		' Steps onto the ValueSets element found above, so that its element children can be
		' selected.
		innerIterator.MoveNext()
		innerIterator = innerIterator.Current.SelectChildren(XPathNodeType.Element)
		If innerIterator.Count > 0 Then
			While innerIterator.MoveNext()
				valueSet = New MoneyInWordsValueSet
				valueSet.ReadXml(innerIterator.Current.SelectChildren(XPathNodeType.Element))
				ValueSets.Add(valueSet)
			End While
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then
			Exit Sub
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>
	''' Returns False unless the item is a MoneyInWordsExercise and its Edit call succeeds. On
	''' success, the answer bank entry at the exercise's index is replaced with its formatted
	''' solution.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		If item Is Nothing Then
			Return False
		End If

		If item.ItemType <> ItemTypeEnumeration.Exercise Then
			Return False
		End If

		'Should use this method to check that the item type ids what you expect
		Dim moneyExercise As MoneyInWordsExercise = TryCast(item, MoneyInWordsExercise)

		If moneyExercise Is Nothing Then
			Return False
		End If

		If moneyExercise.Edit() Then
			AnswerBank.ChangeAnswerBank(moneyExercise.ExerciseIndex, moneyExercise.AcquireFormattedSolution())
			Return True
		End If

		Return False

	End Function

	''' <summary>
	''' MemberwiseClone would leave the copy sharing the same value-set collection, so that field is
	''' replaced with a clone of the collection. The copy is then passed to the Clone overload that
	''' takes it.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim obj As MoneyInWords = CType(MemberwiseClone(), MoneyInWords)

		obj._valueSets = CType(ValueSets.Clone(), MyCollections.TCollection(Of Money.MoneyInWordsValueSet))

		obj = CType(Clone(obj), MoneyInWords)

		Return obj
	End Function
End Class
End Namespace
