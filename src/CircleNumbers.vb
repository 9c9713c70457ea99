' Builds "circle the numbers" worksheets: each exercise is a group of random numbers, optionally
' scaled to decimals, in which the student circles the smallest, biggest, odd or even values.
' GetProperties shows the settings in a property grid and tags each one Refresh, ExerciseSetUpdate
' or ExerciseSetGenerate. ExerciseSetGenerate fills ValueSets, computes solutions, then builds one
' exercise per value set in Items and lays it out. After a file is read, SetupAfterOpen rebuilds
' Items from the value sets that ReadElement loaded. ValueSets and Items stay index-aligned, and
' EditItem and Shuffle rely on that.
Option Strict On
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class CircleNumbers : Inherits ExerciseSet

    ''' <summary>
    ''' Holds one value set per exercise. CreateExercises rebuilds Items from it in index order, and
    ''' Clone swaps in a copy so clones do not share it.
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleNumbersValueSet)
	Public ReadOnly Property ValueSets() As TCollection(Of CircleNumbersValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	<Browsable(True)>
	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
	<Editor(GetType(Properties.Editors.EditorAddends), GetType(System.Drawing.Design.UITypeEditor))>
	Public Property Numbers() As String = CStr(4)

	<Browsable(True)> _
	<PropertyValueDisplayedAs("", "")> _
	Public Property EnhanceHorizontalReadability() As Boolean = False

	<Browsable(True)> _
	<PropertyValueDisplayedAs("Circle Smallest", "Circle Biggest", "Circle Smallest and Biggest", "Circle Odd", "Circle Even")> _
	Public Property Task() As CircleNumbersEnumeration = CircleNumbersEnumeration.Smallest

	<Browsable(True)> _
	<PropertyValueDisplayedAs("Mixed", "Matched")> _
	Public Property Grouping() As CircleNumbersGroupingEnumeration = CircleNumbersGroupingEnumeration.Mixed

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999, 9999999)> _
    Public Property RangeHigh() As Integer = 999

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999, 9999999)> _
    Public Property RangeLow() As Integer = 100

    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced

	<Browsable(True)>
	<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String = CStr(0)

	<Browsable(True)>
	<PropertyValueDisplayedAs("", "")>
	Public Property UseDefaultInstructions() As Boolean = True

	''' <summary>
	''' Properties are appended between GetInitialProperties and GetFinalProperties, so they appear
	''' after the shared leading properties and before the shared trailing ones.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim re As PropertyEnumerator = Nothing, p As PropertyEnumerator = Nothing
		re = GetInitialProperties(propGrid)
        p = propGrid.AppendProperty(re, 2, "Enhance Horizontal Readability", Me, "EnhanceHorizontalReadability", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		p.Property.Value.Look = New PropertyCheckboxLook()
		p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Enhance the readability of numbers in horizontal orientation with common alignment and underlining."
		p = propGrid.AppendProperty(re, 2, "Use Default Instructions", Me, "UseDefaultInstructions", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		p.Property.Value.Look = New PropertyCheckboxLook()
		p.Property.Tag = PropertyTagEnumeration.Refresh
		p.Property.Comment = "Sets whether the default instructions are used in place of any custom instructions."


		p = propGrid.AppendProperty(re, 3, "Task", Me, "Task", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		p.Property.Value.Look = New PropertyRadioButtonLook()
		' Sizing the row by the number of displayed values gives each radio button its own line.
		p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
		p.Property.Comment = "Sets the task for this activity."
		p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        p = propGrid.AppendProperty(re, 1, "Numbers", Me, "Numbers", "")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of values in each column of numbers."
		p = propGrid.AppendProperty(re, 3, "Grouping", Me, "Grouping", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		p.Property.Value.Look = New PropertyRadioButtonLook()
		p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
		p.Property.Comment = "Sets the grouping format for the columns of numbers. The numbers in a matched column will be in the same place-value grouping. Numbers in a mixed column will be from any place-value grouping within the selected range."
		p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		p = propGrid.AppendProperty(re, 3, "Orientation", Me, "Orientation", "")
		p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		p.Property.Value.Look = New PropertyRadioButtonLook()
		p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
		p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		p.Property.Comment = "Sets the exercise orientation."
        ' Uses the same limits as the PropertyValidator attributes on RangeHigh and RangeLow,
        ' formatted with the current culture's group separators, and is shared by both range
        ' comments.
        Dim oSt As String = (-9999999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999).ToString("N0", CultureInfo.CurrentCulture)
        p = propGrid.AppendProperty(re, 1, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: " & oSt
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(re, 1, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: " & oSt
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(re, 3, "Distribution", Me, "Distribution", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook()
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
        p.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p = propGrid.AppendProperty(re, 8001, "Decimals", Me, "Decimals", "")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of decimal places in the numbers."
		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' The instructions are set here from the initial Task (Smallest), before any generation runs.
	''' </summary>
	Public Sub New()
		ElementName = "CircleNumbers"
	    Name = "Circle the Numbers"
        SetDefaultInstructions()
		HasAnswerBank = False
		Appearance.HasAnswerLines = False
	End Sub

	''' <summary>
	''' Custom text is left untouched when UseDefaultInstructions is False. Because
	''' ExerciseSetUpdate calls this method, a Task change rewrites the default text.
	''' </summary>
	Private Sub SetDefaultInstructions()
		If UseDefaultInstructions = True Then
			Select Case Task
				Case CircleNumbersEnumeration.Smallest
					Instructions.Text = "Circle the smallest number in each group."
				Case CircleNumbersEnumeration.Biggest
					Instructions.Text = "Circle the biggest number in each group."
				Case CircleNumbersEnumeration.SmallestBiggest
					Instructions.Text = "Circle the smallest and biggest number in each group."
				Case CircleNumbersEnumeration.Odd
					Instructions.Text = "Circle the odd numbers in each group."
				Case CircleNumbersEnumeration.Even
					Instructions.Text = "Circle the even numbers in each group."
			End Select
		End If
	End Sub

	''' <summary>
	''' The order matters: solutions and exercises are built from ValueSets, so new data must exist
	''' first, and structures need the exercises.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		SetSolutions()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' No new data is generated here. Solutions, exercises and layout are rebuilt from the value
	''' sets already loaded by ReadElement.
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
	''' Solutions are recomputed from the current Task and Grouping without redrawing any values, so
	''' settings tagged ExerciseSetUpdate keep the same numbers.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		SetSolutions()
	    RefreshStructure()
    	SetDefaultInstructions()
        MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' For each exercise this draws a group of values, retrying each value up to 51 times to avoid
	''' repeats inside the group. Whole groups equal to an earlier group are retried up to 1000
	''' times; on the 1001st attempt the repeat is kept and counted in DuplicateCount. ValueSets
	''' gains exactly one set per exercise, which keeps ValueSets(cr) valid for every cr below ctr.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim vs As CircleNumbersValueSet = Nothing
		Dim rangeL As Integer = RangeLow
		Dim rangeH As Integer = RangeHigh
		Dim counter As Integer
		Dim brk As Boolean
        Dim ctr As Integer
        Dim highV, lowV As Integer
		Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)
		Dim numbers() As Integer = AcquireNumbers(Me.Numbers)
		Dim temp As Integer = 0
		Dim distributionRanges As TCollection(Of DigitRange) = Nothing
		Dim allRanges As New TCollection(Of Decimal)
		Dim number As Decimal
		Dim existingKey As Boolean
        Dim dpArray As Integer
        Dim temp2 As Decimal

		' The low end is checked against the high end before the distribution ranges are derived
		' from both.
		rangeL = Utilities.CheckMinValue(rangeL, rangeH)

		distributionRanges = Utilities.SetRanges(rangeL, rangeH)

        ' Clearing here means a generation always replaces every value set, and the duplicate
        ' count restarts at zero.
        ValueSets.Clear()
		DuplicateCount = 0

		For ctr = 0 To NumberOfExercises - 1
			counter = 0
			Do
				allRanges.Clear()

				' In Mixed mode each value is drawn independently across the whole range and takes
				' its own multiplier. The group can therefore mix magnitudes and decimal places,
				' and dpArray keeps the last one drawn.
				If Me.Grouping = CircleNumbersGroupingEnumeration.Mixed Then
					For j As Integer = 0 To numbers(ctr) - 1
						For i As Integer = 0 To 50
							number = CDec(Utilities.GetDistributedRandomInteger(rangeL, rangeH, Distribution, distributionRanges))

							'decimal handling
							temp2 = multipliers(Utilities.GetRandomCounter100)
							dpArray = Utilities.GetNumberOfDecimalPlaces(temp2)
							number *= temp2

							existingKey = False
							For k As Integer = 0 To allRanges.Count - 1
								If number = allRanges(k) Then
									existingKey = True
									Exit For
								End If
							Next k


							' A value is accepted when it is new to the group or on the 51st try
							' (i = 50). A narrow range therefore cannot loop forever, but the
							' group may then hold a repeat.
							If existingKey = False OrElse i = 50 Then
								allRanges.Add(number)
								Exit For
							End If
						Next i
					Next j
				Else
					'gets high and low endpoints
					highV = rangeH
					' In Matched mode one distribution range is picked at random, and each of its
					' ends replaces a user limit only if it lies inside [rangeL, rangeH]. The user
					' limits therefore still bound every draw.
					lowV = rangeL

					temp = MyRandom.Next(distributionRanges.Count)
					temp2 = CInt(distributionRanges(temp).Min)
					If temp2 >= lowV AndAlso temp2 <= highV Then lowV = CInt(temp2)

					' The index variable is reused to hold the chosen range's Max. The index is
					' not needed after the Min lookup above.
					temp = CInt(distributionRanges(temp).Max)
					If temp >= lowV AndAlso temp <= highV Then highV = temp

					' One multiplier is chosen for the whole group, so every value in a Matched
					' group has the same number of decimal places.
					temp2 = multipliers(Utilities.GetRandomCounter100)

					dpArray = Utilities.GetNumberOfDecimalPlaces(temp2)

					For j As Integer = 0 To numbers(ctr) - 1
						For i As Integer = 0 To 50
							' Random.Next excludes its upper bound, so highV + 1 lets highV itself
							' be drawn.
							number = CDec(MyRandom.Next(lowV, highV + 1))
							number = Decimal.Multiply(number, temp2)

							existingKey = False
							For k As Integer = 0 To allRanges.Count - 1
								If number = allRanges(k) Then
									existingKey = True
									Exit For
								End If
							Next k

							If existingKey = False OrElse i = 50 Then
								allRanges.Add(number)
								Exit For
							End If
						Next i

					Next j
				End If

                ' Only earlier exercises are compared. For the first exercise the loop is empty
                ' and brk keeps its default False; for later exercises the loop always runs and
                ' sets brk.
                For cr As Integer = 0 To ctr - 1
                    If ValueSets(cr).IsEqual(allRanges) = True Then
                        brk = True
                        Exit For
                    Else
                        brk = False
                    End If
                Next

				If brk = False Then
					vs = New CircleNumbersValueSet()
					vs.Copy(allRanges)
					vs.DecimalPlaces = dpArray
					ValueSets.Add(vs)
					Exit Do
				Else
					' When counter reaches 1000 the repeated group is stored anyway. The increment
					' below then makes counter 1001, which ends the Do loop, so each exercise gets
					' at most 1001 attempts.
					If counter = 1000 Then
						vs = New CircleNumbersValueSet()
						vs.Copy(allRanges)
						vs.DecimalPlaces = dpArray
						ValueSets.Add(vs)
						DuplicateCount += 1
					End If
					counter += 1
				End If
			Loop Until counter > 1000
		Next ctr

		' Only ever set to True here. A later generation without duplicates does not clear it.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Returns one group size per exercise, with length NumberOfExercises to match the loop in
	''' GenerateNewData. For example, "3|5" splits into {"3","5"} and each exercise draws 3 or 5 at
	''' random. An entry CInt cannot convert throws.
	''' </summary>
	Private Function AcquireNumbers(ByVal range As String) As Integer()
		Dim i As Integer
		Dim spt As String() = Nothing
		Dim retVal() As Integer = Nothing
		Dim temp As Integer
		Dim cnt As Integer

		Dim seperators As Char() = New Char() {"|"c}
		spt = range.Split(seperators)

		cnt = spt.Length

		ReDim retVal(NumberOfExercises - 1)

		For i = 0 To retVal.Length - 1
			temp = MyRandom.Next(0, cnt)
			retVal(i) = CInt(spt(temp))
		Next i

		Return retVal
	End Function

	''' <summary>
	''' Each set receives the current Grouping and Task before solving, so solutions always match
	''' the settings in effect at the time of the call.
	''' </summary>
	Private Sub SetSolutions()
		For Each vs As CircleNumbersValueSet In ValueSets
			vs.Grouping = Grouping
			vs.Task = Task
			vs.CalculateSolution()
		Next vs
	End Sub

	''' <summary>
	''' ExerciseIndex records each exercise's position in ValueSets, and EditItem uses it to address
	''' the matching answer bank entry.
	''' </summary>
	Public Sub CreateExercises()
		Dim ctr As Integer
		Dim newExercise As CircleNumbersExercise
        Items.Clear()
		For ctr = 0 To ValueSets.Count - 1
			newExercise = New CircleNumbersExercise(ValueSets(ctr))
			newExercise.ExerciseIndex = ctr
			Items.Add(newExercise)
		Next ctr
	End Sub

	Public Sub CreateStructure()
		For Each ex As Exercise In Items
			ex.CreateStructure()
		Next ex
	End Sub

    ''' <summary>
    ''' Layout runs in passes. All exercises are formatted first, then the widest label across every
    ''' exercise is found and applied to all of them, and only then are dimensions calculated, so
    ''' every exercise sizes itself with the same label width. The loop variable's type assumes
    ''' Items holds only CircleNumbersExercise objects, as CreateExercises ensures.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim ex As CircleNumbersExercise
        Dim greatest As Integer
        Dim testVal As Integer

        For Each ex In Items
			ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Orientation, Me.EnhanceHorizontalReadability)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next ex

        For Each ex In Items
            testVal = ex.GetGreatestLabelWidth()

            If testVal > greatest Then greatest = testVal
        Next ex

        For Each ex In Items
            ex.HorizontalLabelWidth = greatest
        Next ex

        For Each ex In Items
            ex.CalculateDimensions()
        Next ex
    End Sub

    ''' <summary>
    ''' Value sets are cloned in a scrambled index order and put back into ValueSets. Items is then
    ''' rebuilt from them, so ExerciseIndex follows the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim ctr As Integer
        Dim prbVs As New TCollection(Of CircleNumbersValueSet)
        Dim itms As New ItemCollection
        Dim vs As CircleNumbersValueSet
        Dim ra As TCollection(Of Integer)

        ra = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For ctr = 0 To ValueSets.Count - 1
            prbVs.Add(CType(ValueSets(ra(ctr)).Clone, CircleNumbersValueSet))
            itms.Add(CType(Items(ra(ctr)).Clone, Exercise))
        Next ctr

        ValueSets.Clear()
        Items.Clear()

        For Each vs In prbVs
            ValueSets.Add(CType(vs.Clone, CircleNumbersValueSet))
        Next vs

        CreateExercises()
        CreateStructure()
    End Sub

	''' <summary>
	''' Writes the General properties, then the base content, then a ValueSets element holding each
	''' set. ReadElement looks for this same ValueSets element when reading.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As CircleNumbersValueSet In ValueSets
			writer = vs.WriteXml(writer)
		Next vs
		writer.WriteEndElement()
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Only settings are written here, with no value sets, unlike WriteElement.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

	''' <summary>
	''' A null iterator is ignored. Each child element of the first ValueSets descendant becomes a
	''' new value set, and the set reads the child's own element children. The sets are appended to
	''' ValueSets rather than replacing it.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iter.MoveNext()
            iter = iter.Current.SelectChildren(XPathNodeType.Element)

            If iter.Count > 0 Then
                While iter.MoveNext
                    Dim vs As CircleNumbersValueSet = New CircleNumbersValueSet
                    Dim vsIter As XPathNodeIterator = iter.Current.SelectChildren(XPathNodeType.Element)
                    vs.ReadXml(vsIter)
                    ValueSets.Add(vs)
                End While
            End If
        End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing = False Then
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End If
	End Sub

	''' <summary>
	''' Returns True only when the item is a CircleNumbersExercise and its editor reports a change.
	''' The answer bank entry at the exercise's index is then updated with the new formatted
	''' solution.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		Dim circleExercise As CircleNumbersExercise

		If item Is Nothing = False Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				circleExercise = TryCast(item, CircleNumbersExercise)
				If circleExercise Is Nothing = False Then
					If circleExercise.Edit() = True Then
						AnswerBank.ChangeAnswerBank(circleExercise.ExerciseIndex, circleExercise.AcquireFormattedSolution)
						Return True
					End If
				End If
			End If
		End If
		Return False
	End Function

    ''' <summary>
    ''' MemberwiseClone copies references, so the value set collection is replaced with its own
    ''' clone before the copy is passed to the Clone overload that takes it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cNumbers As CircleNumbers = DirectCast(MemberwiseClone(), CircleNumbers)

        'copy mutables
        cNumbers._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of CircleNumbersValueSet))

        cNumbers = DirectCast(Me.Clone(cNumbers), CircleNumbers)
        Return cNumbers
    End Function
End Class
