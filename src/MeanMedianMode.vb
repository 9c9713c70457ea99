' Builds a set of mean, median, mode and range exercises from random value sets, and stores them
' in the document's XML. ExerciseSetGenerate runs GenerateNewData to fill ValueSets, then
' CreateExercises to rebuild Items with one exercise per value set, then CreateStructure. After a
' document is opened, ReadElement has already filled ValueSets, so SetupAfterOpen only rebuilds
' exercises and structure and then applies formatting through RefreshStructure. ValueSets is the
' state the other steps read, and Items must follow it in the same order, which Shuffle keeps by
' rebuilding Items from the reordered sets.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters

Public Class MeanMedianMode
	Inherits ExerciseSet

#Region " Class Level Declarations "
	''' <summary>
	''' Holds one value set per exercise, in exercise order; CreateExercises builds Items from it,
	''' and WriteElement and ReadElement persist it.
	''' </summary>
	Private _valueSets As New TCollection(Of MeanMedianModeValueSet)
#End Region '/Class Level Declarations
#Region " Properties "

#Region " Settings "

	''' <summary>
	''' GetSelectedOperationArray reads this as bit flags, so several operations can be set at once;
	''' the grid shows them as checkboxes.
	''' </summary>
	<Browsable(True)>
	<PropertyValueDisplayedAs("Mean", "Median", "Mode", "Range")>
	Public Property OperationType As MeanMedianModeEnumerations = MeanMedianModeEnumerations.Mean
	''' <summary>
	''' Holds one or more value counts separated by "|", for example "5|8"; AcquireNumbers picks one
	''' count per exercise.
	''' </summary>
	<Browsable(True)>
	<TypeConverter(GetType(ConverterGeneric))>
	<Editor(GetType(EditorNumbers), GetType(UITypeEditor))>
	Public Property Numbers As String = CStr(6)
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
	Public Property RangeHigh As Integer = 99
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
	Public Property RangeLow As Integer = 1
	<Browsable(True)>
	<PropertyValueDisplayedAs("Normal", "Balanced")>
	Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced
	''' <summary>
	''' GenerateNewData passes this text with 100 to Utilities.AcquireDecimalMultipliers and picks
	''' an entry of the result for each value with Utilities.GetRandomCounter100.
	''' </summary>
	<Browsable(True)>
	<TypeConverter(GetType(ConverterGeneric))>
	<Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))>
	Public Property Decimals As String = CStr(0)

#End Region '/Settings
	Public ReadOnly Property ValueSets As TCollection(Of MeanMedianModeValueSet)
		Get
			Return _valueSets
		End Get
	End Property

#End Region '/Properties
#Region " Methods "

#Region " Smart Property Grid "

	''' <summary>
	''' Adds each setting to the grid between GetInitialProperties and GetFinalProperties, and gives
	''' every setting here the ExerciseSetGenerate tag.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim category As PropertyEnumerator = Nothing
		Dim prop As PropertyEnumerator = Nothing

		category = GetInitialProperties(propGrid)

		'****************************************************************************************************************************************************************
		'Settings
		'****************************************************************************************************************************************************************
		prop = propGrid.AppendProperty(category, 2, "Operation", Me, "OperationType", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		prop.Property.Value.Look = New PropertyCheckboxLook
		' Gives one row per displayed value, so all four options from PropertyValueDisplayedAs
		' show at once; Distribution uses the same rule for its two options.
		prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Sets the activity types. NOTE: If no activity types are selected, the activity will default to the Mean activity type."

		prop = propGrid.AppendProperty(category, 1, "Numbers", Me, "Numbers", "")
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Sets the number of values in each set of numbers."

		' Mirrors the 1 to 99 limits of the PropertyValidatorMinMax attributes on RangeHigh and
		' RangeLow, so both must change together.
		Dim rangeText As String = 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", CultureInfo.CurrentCulture)
		prop = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", "")
		prop.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", "")
		prop.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		prop = propGrid.AppendProperty(category, 3, "Distribution", Me, "Distribution", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		prop.Property.Value.Look = New PropertyRadioButtonLook
		prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
		prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		prop = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", "")
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Sets the number of decimal places in the numbers."

		GetFinalProperties(propGrid)

	End Sub

#End Region '/Smart Property Grid
	Public Sub New()
		MyBase.New()
		' ElementName is the XML element name that WriteElement writes.
		ElementName = "MeanMedianMode"
		Name = "Mean Median Mode Range"
		Instructions.Text = "Solve."
	End Sub

#Region " Commands "

	''' <summary>
	''' Order matters: Items are built from the freshly generated ValueSets, and structure from the
	''' new Items, before the base class runs.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()

		MyBase.ExerciseSetGenerate()
	End Sub
	''' <summary>
	''' Skips GenerateNewData because ReadElement has already restored ValueSets; regenerating here
	''' would replace the saved numbers.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub
	Public Overrides Sub ExerciseSetUpdate()
		MyBase.ExerciseSetUpdate()
	End Sub

#Region " Commands "

	''' <summary>
	''' For each exercise, draws a distributed random integer in the low to high range for each
	''' value and scales it by a multiplier from the decimal table. It retries until the set differs
	''' from every earlier set.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim valueSet As MeanMedianModeValueSet
		Dim min As Integer = RangeLow
		Dim max As Integer = RangeHigh
		Dim tries As Integer
		Dim found As Boolean
		Dim decimalPlaces As Integer
		Dim multiplier As Decimal
		Dim decimalMultipliers As Decimal() = Utilities.AcquireDecimalMultipliers(Decimals, 100)
		Dim valueList As ArrayList = GetSelectedOperationArray()
		Dim targetNumbers As Integer() = AcquireNumbers(Numbers)

		min = Utilities.CheckMinValue(min, max)
		Dim rangeList As TCollection(Of DigitRange) = Utilities.SetRanges(min, max)
		Dim values As New TCollection(Of Decimal)
		' Clearing here makes each call replace all sets, so DuplicateCount counts only this run.
		ValueSets.Clear()
		DuplicateCount = 0
		Dim decimalValue As Decimal

		For i As Integer = 0 To NumberOfExercises - 1
			tries = 0
			Do
				values.Clear()
				For j As Integer = 0 To targetNumbers(i) - 1
					decimalValue = CDec(Utilities.GetDistributedRandomInteger(min, max, Distribution, rangeList))
					multiplier = decimalMultipliers(Utilities.GetRandomCounter100)
					decimalPlaces = Utilities.GetNumberOfDecimalPlaces(multiplier)
					decimalValue = decimalValue * multiplier
					values.Add(decimalValue)
				Next
				' Compares only with earlier sets; for the first exercise this loop is empty and
				' found keeps its initial False, so the first set is always accepted.
				For j As Integer = 0 To i - 1
					If ValueSets(j).IsEqual(values) Then
						found = True
						Exit For
					Else
						found = False
					End If
				Next
				If Not found Then
					valueSet = New MeanMedianModeValueSet
					valueSet.LoadValues(values, valueList)
					ValueSets.Add(valueSet)
					Exit Do
				End If
				' Attempts run while tries is 0 to 1000, so there are up to 1001 draws. If the
				' last draw still matches an earlier set, it is kept anyway and counted in
				' DuplicateCount; tries then becomes 1001 and the loop ends.
				If tries = 1000 Then
					valueSet = New MeanMedianModeValueSet
					valueSet.LoadValues(values, valueList)
					ValueSets.Add(valueSet)
					DuplicateCount += 1
				End If
				tries += 1
			Loop While tries <= 1000
		Next

		If DuplicateCount > 0 Then ShowDuplicates = True

	End Sub

	''' <summary>
	''' Splits the text on "|" and picks a random piece for each exercise, so "5|8" with three
	''' exercises could give 8, 5, 5; a piece that is not a whole number makes CInt throw.
	''' </summary>
	Private Function AcquireNumbers(ByVal range As String) As Integer()
		Dim ranges() As String = range.Split("|"c)
		Dim rangeUbound As Integer = ranges.Length
		Dim index As Integer
		Dim result(NumberOfExercises - 1) As Integer
		For i As Integer = 0 To result.Length - 1
			index = MyRandom.Next(0, rangeUbound)
			result(i) = CInt(ranges(index))
		Next
		Return result
	End Function
	''' <summary>
	''' Maps each set flag to a code: Mean 1, Median 2, Mode 3, Range 4, so Mean with Mode gives 1,
	''' 3. With no flag set it falls back to Mean, as the grid comment tells the user.
	''' </summary>
	Private Function GetSelectedOperationArray() As ArrayList
		Dim list As New ArrayList
		If (OperationType And MeanMedianModeEnumerations.Mean) = MeanMedianModeEnumerations.Mean Then list.Add(1)
		If (OperationType And MeanMedianModeEnumerations.Median) = MeanMedianModeEnumerations.Median Then list.Add(2)
		If (OperationType And MeanMedianModeEnumerations.Mode) = MeanMedianModeEnumerations.Mode Then list.Add(3)
		If (OperationType And MeanMedianModeEnumerations.Range) = MeanMedianModeEnumerations.Range Then list.Add(4)
		If list.Count = 0 Then list.Add(1)
		Return list
	End Function
	''' <summary>
	''' ExerciseIndex is the item's position, which EditItem uses to address its AnswerBank entry,
	''' so Items must be rebuilt whenever ValueSets is reordered.
	''' </summary>
	Public Sub CreateExercises()

		Items.Clear()
		Dim item As MeanMedianModeExercise
		For i As Integer = 0 To ValueSets.Count - 1
			item = New MeanMedianModeExercise(ValueSets(i))
			item.ExerciseIndex = i
			Items.Add(item)
		Next

	End Sub
	Public Sub CreateStructure()

		For Each exercise As Exercise In Items
			exercise.CreateStructure()
		Next

	End Sub
	''' <summary>
	''' Makes three passes over all items: fonts and numbering first, then the shared answer line
	''' width, then CalculateDimensions last, after the answer line width and options have been set.
	''' </summary>
	Public Sub RefreshStructure()

		For Each exercise As MeanMedianModeExercise In Items
			exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next

		SetAnswerLines()

		For Each exercise As MeanMedianModeExercise In Items
			exercise.CalculateDimensions()
		Next

	End Sub
	''' <summary>
	''' Finds the widest answer label across all items and gives that width to every item, so answer
	''' lines line up; labels 40, 55 and 48 wide all get 55. With no items maxWidth stays 0 and
	''' nothing is set.
	''' </summary>
	Public Sub SetAnswerLines()
		Dim maxWidth As Integer
		Dim width As Integer
		For Each item As MeanMedianModeExercise In Items
			width = item.AcquireAnswerLabelWidth
			If width > maxWidth Then maxWidth = width
		Next
		For Each item As MeanMedianModeExercise In Items
			item.AnswerLineWidth = maxWidth
			item.SetAnswerLineOptions(Appearance.AnswerLines)
		Next
	End Sub

#End Region '/Commands

#Region " Shuffle "

	''' <summary>
	''' Builds a random order and rebuilds ValueSets as clones in that order. It then recreates
	''' Items from them, so each ExerciseIndex matches its new position.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim shuffledSets As New TCollection(Of MeanMedianModeValueSet)
		Dim shuffledItems As New ItemCollection
		' list(i) is the old index whose set moves to position i.
		Dim list As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
		For i As Integer = 0 To ValueSets.Count - 1
			shuffledSets.Add(CType(ValueSets(list(i)).Clone, MeanMedianModeValueSet))
			shuffledItems.Add(CType(Me.Items(list(i)).Clone, Exercise))
		Next

		ValueSets.Clear()
		Me.Items.Clear()

		For Each item As MeanMedianModeValueSet In shuffledSets
			ValueSets.Add(CType(item.Clone, MeanMedianModeValueSet))
		Next
		Me.CreateExercises()
		Me.CreateStructure()
	End Sub

#End Region '/Shuffle

#Region " Write XML "

	''' <summary>
	''' Writes the settings under "General", then the base content, then a ValueSets wrapper with
	''' one child per set, which is the layout ReadElement expects.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueSet As MeanMedianModeValueSet In ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()
		Return writer

	End Function
	''' <summary>
	''' Saves the settings and base options only; value sets are not part of the options.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

#End Region '/Write XML

#Region " Read XML "

	Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")

		MyBase.ReadElement(iterator)

		' Takes the first ValueSets element below the current node and passes each child's element
		' children to ReadXml, appending the sets in the order they were written.
		Dim list As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		list.MoveNext()
		list = list.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

		If list.Count > 0 Then
			Dim valueSet As MeanMedianModeValueSet
			Dim iter As Xml.XPath.XPathNodeIterator
			While list.MoveNext
				valueSet = New MeanMedianModeValueSet
				iter = list.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
				valueSet.ReadXml(iter)
				ValueSets.Add(valueSet)
			End While
		End If

	End Sub
	Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")

		MyBase.ReadOptions(iterator)

	End Sub

#End Region '/Read XML

#End Region '/Commands

#Region " Edit "

	''' <summary>
	''' Returns True only when a MeanMedianModeExercise accepts its edit; the answer bank entry at
	''' its ExerciseIndex is then replaced with the new formatted solution. Every other case returns
	''' False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		' Exit Function here returns the Boolean default, False.
		If item Is Nothing Then Exit Function
		If item.ItemType = ItemTypeEnumeration.Exercise Then
			Dim exercise As MeanMedianModeExercise = TryCast(item, MeanMedianModeExercise)
			If exercise IsNot Nothing Then
				If exercise.Edit Then
					AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
					Return True
				Else
					Return False
				End If
			End If
		End If
		Return False
	End Function

#End Region '/Edit

#Region " Cloning "

	''' <summary>
	''' MemberwiseClone copies the _valueSets reference, so the copy gets the result of
	''' ValueSets.Clone instead, before Clone(copy) finishes the copy.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim copy As MeanMedianMode = CType(MemberwiseClone(), MeanMedianMode)
		copy._valueSets = CType(ValueSets.Clone, TCollection(Of MeanMedianModeValueSet))
		copy = CType(Clone(copy), MeanMedianMode)
		Return copy
	End Function

#End Region '/Cloning

#End Region '/Methods
End Class
