' Builds and maintains a set of trail puzzles. For each exercise it generates random grid values,
' picks one fixed trail of cell indices and computes the solution from the values along that
' trail. SecretTrails owns the list of SecretTrailsValueSet objects: GenerateNewData fills it,
' CreateExercises wraps each set in a SecretTrailsExercise, CreateStructure pushes the values into
' each exercise's table, and RefreshStructure formats and measures those tables. After loading,
' the value sets come from XML instead of being generated, so only the exercise, structure and
' refresh steps run. Value sets are written to and read back from XML in a fixed element and
' attribute order.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Puzzles
	''' <summary>
	''' Exercise set whose generated data lives in _valueSets. The Items collection is rebuilt from
	''' that list by CreateExercises, so items and value sets stay in the same order.
	''' </summary>
	Public Class SecretTrails
		Inherits ExerciseSet

		''' <summary>
		''' One value set per exercise, in exercise order. Each item's ExerciseIndex is its position
		''' in this list.
		''' </summary>
		Private _valueSets As New TCollection(Of SecretTrailsValueSet)

		Public ReadOnly Property ValueSets() As TCollection(Of SecretTrailsValueSet)
			Get
				Return _valueSets
			End Get
		End Property

		Private _operation As SecretTrailsOperationEnumeration = SecretTrailsOperationEnumeration.Addition
		<System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Addition", "Subtraction")> Public Property Operation() As SecretTrailsOperationEnumeration
			Get
				Return _operation
			End Get
			Set(ByVal value As SecretTrailsOperationEnumeration)
				_operation = value
			End Set
		End Property

		Private _trailSize As SecretTrailsTrailSizeEnumeration = SecretTrailsTrailSizeEnumeration.ThreeXThree
		<System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("3 x 3", "4 x 4")>
		Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
			Get
				Return _trailSize
			End Get
			Set(ByVal value As SecretTrailsTrailSizeEnumeration)
				_trailSize = value
			End Set
		End Property

		''' <summary>
		''' Limited by the grid validator to -999..999. GenerateNewData runs both bounds through
		''' CheckMinValue before drawing any values.
		''' </summary>
		Private _rangeHigh As Integer = 10
		<System.ComponentModel.Browsable(True),
		 VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> Public Property RangeHigh() As Integer
			Get
				Return _rangeHigh
			End Get
			Set(ByVal value As Integer)
				_rangeHigh = value
			End Set
		End Property

		Private _rangeLow As Integer = 1
		<System.ComponentModel.Browsable(True),
		 VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> Public Property RangeLow() As Integer
			Get
				Return _rangeLow
			End Get
			Set(ByVal value As Integer)
				_rangeLow = value
			End Set
		End Property

		''' <summary>
		''' Kept as a string and handed straight to AcquireDecimalMultipliers, which turns it into
		''' the multipliers applied to each drawn integer.
		''' </summary>
		Private _decimalPlaces As String = 0
		<System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
		 System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))> Public Property DecimalPlaces() As String
			Get
				Return _decimalPlaces
			End Get
			Set(ByVal value As String)
				_decimalPlaces = value
			End Set
		End Property

		''' <summary>
		''' Cell size in hundredths of an inch. The shown code reads it only in RefreshStructure, so
		''' changing it needs a refresh rather than new data.
		''' </summary>
		Private _cellSize As Integer = 40
		<System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 25, 100)>
		Public Property CellSize() As Integer
			Get
				Return _cellSize
			End Get
			Set(ByVal value As Integer)
				_cellSize = value
			End Set
		End Property

		''' <summary>
		''' Adds this set's editable properties between the base class's initial and final entries.
		''' The Tag separates properties that feed GenerateNewData from CellSize, which only feeds
		''' RefreshStructure.
		''' </summary>
		Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
			If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

			Dim pos1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			Dim fp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

			pos1 = Me.GetInitialProperties(propGrid)

			fp = propGrid.AppendProperty(pos1, 3, "Operation", Me, "Operation", "")
			fp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			fp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
			' Sizes the row so every radio option gets its own line. With two displayed values,
			' the row is twice the normal height.
			fp.Property.HeightMultiplier = fp.Property.Value.GetDisplayedValues().Length
			fp.Property.Comment = "Sets the operation for the secret trails."
			fp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			fp = propGrid.AppendProperty(pos1, 3, "Trail Size", Me, "TrailSize", "")
			fp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			fp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
			fp.Property.HeightMultiplier = fp.Property.Value.GetDisplayedValues().Length
			fp.Property.Comment = "Sets the size of the secret trails."
			fp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			' Built in the current culture so the help text matches the -999 to 999 limits of the
			' validators on RangeHigh and RangeLow.
			Dim s1 As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)
			fp = propGrid.AppendProperty(pos1, 1, "Range High", Me, "RangeHigh", "")
			fp.Property.Comment = "Sets the high end of the value range. Valid values: " & s1
			fp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			fp = propGrid.AppendProperty(pos1, 1, "Range Low", Me, "RangeLow", "")
			fp.Property.Comment = "Sets the low end of the value range. Valid values: " & s1
			fp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			fp = propGrid.AppendProperty(pos1, 8001, "Decimals", Me, "DecimalPlaces", "")
			fp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			fp.Property.Comment = "Sets the number of decimal places."

			fp = propGrid.AppendProperty(pos1, 5, "Cell Size", Me, "CellSize", "")
			fp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
			fp.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
			' Cell size only changes layout, so it is tagged Refresh instead of
			' ExerciseSetGenerate.
			fp.Property.Tag = PropertyTagEnumeration.Refresh

			Me.GetFinalProperties(propGrid)
		End Sub

		''' <summary>
		''' Defaults to three exercises with no answer bank. The exercises' AcquireFormattedSolution
		''' returns an empty string, so there would be nothing to list.
		''' </summary>
		Public Sub New()

			ElementName = "Puzzles.SecretTrails"
			Name = "Secret Trails"
			NumberOfExercises = 3
			Instructions.Text = "Find the secret trail."
			HasAnswerBank = False

		End Sub

		''' <summary>
		''' Order matters: new value sets must exist before exercises wrap them, and exercises must
		''' exist before their tables receive values. The base call runs last, on the finished
		''' items.
		''' </summary>
		Public Overrides Sub ExerciseSetGenerate()
			GenerateNewData()
			CreateExercises()
			CreateStructure()

			MyBase.ExerciseSetGenerate()
		End Sub

		''' <summary>
		''' Value sets were already restored by ReadElement, so nothing is generated. Exercises and
		''' tables are rebuilt from those sets and formatted before the base setup receives the
		''' width.
		''' </summary>
		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
			CreateExercises()
			CreateStructure()
			RefreshStructure()

			MyBase.SetupAfterOpen(width)
		End Sub

		Public Overrides Sub Refresh()
			RefreshStructure()
			MyBase.Refresh()
		End Sub

		Public Overrides Sub ExerciseSetUpdate()
			RefreshStructure()       'need to refresh table after user edit
			MyBase.ExerciseSetUpdate()
		End Sub

		''' <summary>
		''' Fills ValueSets with NumberOfExercises sets, retrying each one until its solution
		''' differs from every set already kept in this run.
		''' </summary>
		Public Overrides Sub GenerateNewData()
			Dim valueSet As SecretTrailsValueSet

			Dim lowValue As Integer = Me.RangeLow
			Dim highValue As Integer = Me.RangeHigh
			lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)
			Dim counter As Integer
			Dim value1 As Decimal
			' Each drawn value gets its own multiplier, indexed by GetRandomCounter100.
			Dim multipliers As Decimal() = MyMath.Utilities.AcquireDecimalMultipliers(Me.DecimalPlaces, 100)
			Dim numberOfValues As Integer

			' The value counts are 10 for 3 x 3 and 17 for 4 x 4. Every trail index that gets
			' summed stays below these counts (at most 8 and 15).
			Select Case Me.TrailSize
				Case SecretTrailsTrailSizeEnumeration.ThreeXThree
					numberOfValues = 10
				Case SecretTrailsTrailSizeEnumeration.FourXFour
					numberOfValues = 17
			End Select

			Me.ValueSets.Clear()
			Me.DuplicateCount = 0   'counts the number of duplicate value sets created
			For i1 As Integer = 0 To Me.NumberOfExercises - 1

				counter = 0
				' Up to 1001 attempts per exercise, with counter running 0 to 1000. A new solution
				' is kept at once. If attempt 1000 is still a duplicate, it is kept anyway and
				' counted, and the loop ends when counter becomes 1001.
				Do
					valueSet = New SecretTrailsValueSet
					For i As Integer = 0 To numberOfValues - 1
						value1 = MyRandom.Next(lowValue, highValue + 1)
						value1 *= multipliers(MyMath.Utilities.GetRandomCounter100())
						valueSet.Values.Add(value1)
					Next
					' Operation and trail must be set before CalculateSolution, which reads both
					' and, for subtraction, rewrites one value.
					valueSet.Operation = Me.Operation
					valueSet.TrailSize = Me.TrailSize
					If Me.TrailSize = SecretTrailsTrailSizeEnumeration.ThreeXThree Then
						valueSet.AddTrail(GetTrailArray3x3())
					Else
						valueSet.AddTrail(GetTrailArray4x4())
					End If

					valueSet.CalculateSolution()

					' Duplicates are judged by solution alone. Two grids with different values but
					' the same solution of, say, 17 count as duplicates.
					If IsDuplicate(valueSet) = False Then
						Me.ValueSets.Add(valueSet)
						Exit Do
					Else
						If counter = 1000 Then  'if no new values are possible then discontinue
							Me.ValueSets.Add(valueSet)
							Me.DuplicateCount += 1
						End If
					End If

					counter += 1
				Loop While counter <= 1000

			Next
			' Raised once any set was kept despite a repeated solution; DuplicateCount holds how
			' many.
			If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

		End Sub

		''' <summary>
		''' Linear scan over the sets kept so far. ValueSets was cleared at the start of
		''' GenerateNewData, so sets from earlier runs never count.
		''' </summary>
		Private Function IsDuplicate(ByVal valueSet As SecretTrailsValueSet) As Boolean
			For i As Integer = 0 To Me.ValueSets.Count - 1
				If Me.ValueSets(i).Solution = valueSet.Solution Then
					Return True
				End If
			Next
			Return False
		End Function

		''' <summary>
		''' Returns one of the fixed trails for the 3 x 3 grid, chosen by a random case number. Each
		''' entry is an index into the value set's Values. Every trail here ends in 11, which
		''' CalculateSolution never sums.
		''' </summary>
		Private Shared Function GetTrailArray3x3() As Integer()
			Dim trail As Integer()

			Select Case MyMath.Utilities.GetRandomInteger(0, 32)
				Case 0
					trail = {0, 3, 6, 7, 8, 11}
					Return trail
				Case 1
					trail = {0, 1, 2, 5, 8, 11}
					Return trail
				Case 2
					trail = {0, 1, 4, 5, 8, 11}
					Return trail
				Case 3
					trail = {0, 3, 4, 7, 8, 11}
					Return trail
				Case 4
					trail = {0, 1, 2, 5, 4, 7, 8, 11}
					Return trail
				Case 5
					trail = {0, 3, 4, 1, 2, 5, 8, 11}
					Return trail
				Case 6
					trail = {0, 3, 4, 5, 8, 11}
					Return trail
				Case 7
					trail = {0, 1, 4, 7, 8, 11}
					Return trail
				Case 8
					trail = {6, 3, 4, 5, 8, 11}
					Return trail
				Case 9
					trail = {6, 7, 4, 5, 8, 11}
					Return trail
				Case 10
					trail = {6, 3, 4, 7, 8, 11}
					Return trail
				Case 11
					trail = {6, 7, 8, 11}
					Return trail
				Case 12
					trail = {6, 3, 0, 1, 2, 5, 8, 11}
					Return trail
				Case 13
					trail = {6, 3, 0, 1, 4, 7, 8, 11}
					Return trail
				Case 14
					trail = {6, 3, 4, 1, 2, 5, 8, 11}
					Return trail
				Case 15
					trail = {6, 3, 0, 1, 4, 5, 8, 11}
					Return trail
				Case 16
					trail = {3, 0, 1, 2, 5, 8, 11}
					Return trail
				Case 17
					trail = {3, 4, 7, 8, 11}
					Return trail
				Case 18
					trail = {3, 6, 7, 8, 11}
					Return trail
				Case 19
					trail = {3, 4, 5, 8, 11}
					Return trail
				Case 20
					trail = {3, 4, 1, 2, 5, 8, 11}
					Return trail
				Case 21
					trail = {3, 6, 7, 4, 5, 8, 11}
					Return trail
				Case 22
					trail = {3, 0, 1, 4, 7, 8, 11}
					Return trail
				Case 23
					trail = {3, 6, 7, 4, 5, 8, 11}
					Return trail
				Case 24
					trail = {3, 0, 1, 2, 5, 8, 11}
					Return trail
				Case 25
					trail = {3, 4, 7, 8, 11}
					Return trail
				Case 26
					trail = {3, 6, 7, 8, 11}
					Return trail
				Case 27
					trail = {3, 4, 5, 8, 11}
					Return trail
				Case 28
					trail = {3, 4, 1, 2, 5, 8, 11}
					Return trail
				Case 29
					trail = {3, 6, 7, 4, 5, 8, 11}
					Return trail
				Case 30
					trail = {3, 0, 1, 4, 7, 8, 11}
					Return trail
				Case 31
					trail = {3, 6, 7, 4, 5, 8, 11}
					Return trail

			End Select
			Return Nothing
		End Function

		''' <summary>
		''' Same scheme for 4 x 4. The entries are indices into 17 values, and every trail ends in
		''' 19, which is left out of the sum.
		''' </summary>
		Private Shared Function GetTrailArray4x4() As Integer()
			Dim trail As Integer()

			Select Case MyMath.Utilities.GetRandomInteger(0, 32)
				Case 0
					trail = {8, 4, 5, 6, 2, 3, 7, 11, 15, 19}
					Return trail
				Case 1
					trail = {8, 12, 13, 9, 5, 6, 10, 14, 15, 19}
					Return trail
				Case 2
					trail = {8, 9, 13, 14, 10, 11, 15, 19}
					Return trail
				Case 3
					trail = {8, 4, 5, 9, 13, 14, 10, 11, 15, 19}
					Return trail
				Case 4
					trail = {8, 4, 0, 1, 2, 3, 7, 11, 15, 19}
					Return trail
				Case 5
					trail = {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
					Return trail
				Case 6
					trail = {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
					Return trail
				Case 7
					trail = {8, 9, 10, 6, 7, 11, 15, 19}
					Return trail
				Case 8
					trail = {0, 4, 5, 9, 10, 14, 15, 19}
					Return trail
				Case 9
					trail = {0, 1, 2, 6, 10, 14, 15, 19}
					Return trail
				Case 10
					trail = {0, 4, 8, 12, 13, 9, 10, 11, 15, 19}
					Return trail
				Case 11
					trail = {0, 4, 8, 12, 13, 14, 15, 19}
					Return trail
				Case 12
					trail = {0, 1, 2, 3, 7, 6, 10, 14, 15, 19}
					Return trail
				Case 13
					trail = {0, 4, 8, 9, 5, 6, 10, 14, 15, 19}
					Return trail
				Case 14
					trail = {0, 1, 5, 9, 10, 11, 15, 19}
					Return trail
				Case 15
					trail = {0, 1, 2, 6, 10, 14, 15, 19}
					Return trail
				Case 16
					trail = {4, 5, 6, 10, 9, 13, 14, 15, 19}
					Return trail
				Case 17
					trail = {4, 0, 1, 5, 9, 10, 11, 15, 19}
					Return trail
				Case 18
					trail = {4, 8, 9, 10, 14, 15, 19}
					Return trail
				Case 19
					trail = {4, 5, 6, 10, 14, 15, 19}
					Return trail
				Case 20
					trail = {4, 8, 12, 13, 14, 10, 11, 15, 19}
					Return trail
				Case 21
					trail = {4, 5, 6, 2, 3, 7, 11, 15, 19}
					Return trail
				Case 22
					trail = {4, 8, 9, 5, 6, 10, 11, 15, 19}
					Return trail
				Case 23
					trail = {4, 0, 1, 5, 9, 13, 14, 10, 11, 15, 19}
					Return trail
				Case 24
					trail = {12, 13, 9, 5, 6, 7, 11, 15, 19}
					Return trail
				Case 25
					trail = {12, 8, 4, 5, 1, 2, 6, 7, 11, 15, 19}
					Return trail
				Case 26
					trail = {12, 8, 9, 10, 11, 15, 19}
					Return trail
				Case 27
					trail = {12, 13, 9, 10, 14, 15, 19}
					Return trail
				Case 28
					trail = {12, 8, 9, 10, 6, 7, 11, 15, 19}
					Return trail
				Case 29
					trail = {12, 8, 4, 5, 9, 10, 14, 15, 19}
					Return trail
				Case 30
					trail = {12, 13, 14, 10, 6, 2, 3, 7, 11, 15, 19}
					Return trail
				Case 31
					trail = {12, 8, 4, 5, 6, 7, 11, 15, 19}
					Return trail

			End Select
			Return Nothing
		End Function

		''' <summary>
		''' Rebuilds Items from ValueSets, one exercise per set. Each exercise holds the same value
		''' set object, not a copy, and ExerciseIndex records its position for EditItem.
		''' </summary>
		Public Sub CreateExercises()
			Me.Items.Clear()
			For i As Integer = 0 To ValueSets.Count - 1
				Dim exercise As New SecretTrailsExercise(ValueSets(i))
				exercise.ExerciseIndex = i
				Me.Items.Add(exercise)
			Next
		End Sub

		''' <summary>
		''' Pushes each value set into its exercise's table. It must follow CreateExercises, since
		''' it only walks the current Items.
		''' </summary>
		Public Sub CreateStructure()
			For Each exercise As Exercise In Me.Items
				exercise.CreateStructure()
			Next
		End Sub

		''' <summary>
		''' Works in two passes: every table is first formatted with the current fonts, colours and
		''' cell size, and only then are exercise dimensions read from the tables. Both loops cast
		''' each item to SecretTrailsExercise, which holds while Items is filled by CreateExercises.
		''' </summary>
		Public Sub RefreshStructure()
			For Each exercise As SecretTrailsExercise In Me.Items
				exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.CellSize)
				exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			Next

			For Each exercise As SecretTrailsExercise In Me.Items
				exercise.CalculateDimensions()
			Next
		End Sub

		''' <summary>
		''' Reorders the value sets by a scrambled index list, then rebuilds the exercises so
		''' ExerciseIndex matches the new order. Example: with three sets and scramble {2, 0, 1},
		''' the old third set becomes the first.
		''' </summary>
		Public Overrides Sub Shuffle()
			Dim shuffledSets As New TCollection(Of SecretTrailsValueSet)
			Dim items1 As New ItemCollection
			Dim scramble As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

			For i As Integer = 0 To Me.ValueSets.Count - 1
				shuffledSets.Add(DirectCast(Me.ValueSets(scramble(i)).Clone(), SecretTrailsValueSet))
				items1.Add(DirectCast(Me.Items(scramble(i)).Clone(), Exercise))
			Next

			' ValueSets can be emptied here because shuffledSets already holds clones of every
			' set. Those clones are cloned again as they go back in.
			Me.ValueSets.Clear()
			Me.Items.Clear()

			For Each valueSet1 As SecretTrailsValueSet In shuffledSets
				Me.ValueSets.Add(DirectCast(valueSet1.Clone(), SecretTrailsValueSet))
			Next

			Me.CreateExercises()
			Me.CreateStructure()
		End Sub

		''' <summary>
		''' Writes properties, then base content, then a ValueSets element with one valueSet child
		''' per set; ReadElement expects this layout.
		''' </summary>
		Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteElement(writer)

			'write table
			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
			For Each valueSet As SecretTrailsValueSet In Me.ValueSets
				writer = valueSet.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteEndElement()  'SecretTrails element
			Return writer
		End Function

		''' <summary>
		''' Unlike WriteElement, writes no ValueSets element.
		''' </summary>
		Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteOptions(writer)
			Return writer
		End Function

		''' <summary>
		''' Reads settings and base content, then finds the first ValueSets descendant and passes
		''' each child element's children to a new SecretTrailsValueSet. Sets are appended without
		''' clearing ValueSets first; SetupAfterOpen then builds exercises from them.
		''' </summary>
		Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub

			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadElement(iterator)

			'read table
			Dim iter1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			' Moves onto the ValueSets element itself before asking for its children.
			iter1.MoveNext()
			iter1 = iter1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
			If iter1.Count > 0 Then
				Do While iter1.MoveNext = True
					' ReadXml receives an iterator over this valueSet's children and reads the
					' attributes from its starting node.
					Dim iter2 As System.Xml.XPath.XPathNodeIterator = iter1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
					Dim ss As New SecretTrailsValueSet
					ss.ReadXml(iter2)
					Me.ValueSets.Add(ss)
				Loop
			End If

		End Sub

		Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub

			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End Sub

		''' <summary>
		''' Only exercise items of this class are edited. SecretTrailsExercise.Edit below shows a
		''' message and returns False, so for these exercises the answer bank is not touched and
		''' False is returned.
		''' </summary>
		Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
			If item Is Nothing Then Return False

			If item.ItemType = ItemTypeEnumeration.Exercise Then
				Dim exercise As SecretTrailsExercise = TryCast(item, SecretTrailsExercise)
				If exercise Is Nothing Then Return False

				If exercise.Edit Then
					Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
					Return True
				End If
			End If
			Return False
		End Function

		''' <summary>
		''' MemberwiseClone alone would leave both sets sharing one ValueSets collection, so the
		''' collection is cloned before the base Clone overload finishes the copy.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim set2 As SecretTrails = DirectCast(Me.MemberwiseClone(), SecretTrails)
			set2._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of SecretTrailsValueSet))
			set2 = DirectCast(Me.Clone(set2), SecretTrails)
			Return set2
		End Function

	End Class

	''' <summary>
	''' One puzzle on the page. It pairs a value set with the table that displays it, and places the
	''' table to the right of the exercise number.
	''' </summary>
	Public Class SecretTrailsExercise
		Inherits Items.Exercise

		Private _table As New SecretTrailsTable
		Private _valueSet As New SecretTrailsValueSet

		''' <summary>
		''' Keeps the caller's value set object; CreateStructure and RefreshStructureFormat both
		''' read it.
		''' </summary>
		Public Sub New(ByVal valueSet As SecretTrailsValueSet)
			_valueSet = valueSet
		End Sub

		Public Overrides Sub CreateStructure()
			Me._table.ApplyValues(_valueSet)
		End Sub

		Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)
			Me._table.Refresh(font, color, keyColor, cellSize, _valueSet)
		End Sub

		''' <summary>
		''' Outer width adds the numbering area to the table width. A 160-wide table with a 30-wide
		''' numbering area gives 190.
		''' </summary>
		Public Overrides Sub CalculateDimensions()
			Me.InnerHeight = Me._table.Height
			Me.InnerWidth = Me._table.Width
			Me.OuterWidth = Me._table.Width + Me.ExerciseNumberingAreaWidth
		End Sub

		''' <summary>
		''' The table's left edge is shifted past the numbering area so it does not overlap the
		''' exercise number.
		''' </summary>
		Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
			MyBase.SetLocationLeft(left, columnWidth)
			Me._table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
		End Sub

		''' <summary>
		''' Uses Me.Top after the base call has set it, so the table shares the exercise's top edge.
		''' </summary>
		Public Overrides Sub SetLocationTop(ByVal top As Integer)
			MyBase.SetLocationTop(top)
			Me._table.SetLocationTop(Me.Top)
		End Sub

		''' <summary>
		''' There is no editor for this exercise type; returning False tells EditItem nothing
		''' changed.
		''' </summary>
		Public Overrides Function Edit() As Boolean
			Utilities.ShowNoEditorMessage()
			Return False
		End Function

		Public Overrides Function AcquireFormattedSolution() As String
			Return String.Empty
		End Function

		Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
			Me._table.ApplyKeyColorChange(keyColor)
		End Sub


		Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			MyBase.AdjustLocationLeft(leftAdjustment)
			Me._table.AdjustLocationLeft(leftAdjustment)
		End Sub

		Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			MyBase.AdjustLocationTop(topAdjustment)
			Me._table.AdjustLocationTop(topAdjustment)
		End Sub

		''' <summary>
		''' Gives the copy its own value set object, table and number label, so moving or
		''' reformatting the copy leaves the original's layout alone.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim exercise As SecretTrailsExercise = DirectCast(Me.MemberwiseClone(), SecretTrailsExercise)
			exercise._valueSet = DirectCast(Me._valueSet.Clone, SecretTrailsValueSet)
			exercise._table = DirectCast(Me._table.Clone, SecretTrailsTable)
			exercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
			Return exercise
		End Function

		''' <summary>
		''' Draws the number label first, then the table, passing drawKey and toPrinter to both
		''' unchanged.
		''' </summary>
		Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
			Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
			Me._table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

		End Sub

		Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			Return Nothing
		End Function

	End Class

	''' <summary>
	''' Data for one puzzle: the grid values, the trail through them, the operation and the computed
	''' solution. This is what gets saved to XML.
	''' </summary>
	Public Class SecretTrailsValueSet
		Implements ICloneable

		Public Sub New()

		End Sub

		''' <summary>
		''' Indices into Values in trail order. Set by AddTrail or ReadXml; AddTrail keeps the
		''' caller's array rather than copying it.
		''' </summary>
		Private _trail As Integer()

		Private _operation As SecretTrailsOperationEnumeration
		Public Property Operation() As SecretTrailsOperationEnumeration
			Get
				Return _operation
			End Get
			Set(ByVal value As SecretTrailsOperationEnumeration)
				_operation = value
			End Set
		End Property

		Private _trailSize As SecretTrailsTrailSizeEnumeration
		Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
			Get
				Return _trailSize
			End Get
			Set(ByVal value As SecretTrailsTrailSizeEnumeration)
				_trailSize = value
			End Set
		End Property

		Private _values As New TCollection(Of Decimal)

		Public ReadOnly Property Values() As TCollection(Of Decimal)
			Get
				Return _values
			End Get
		End Property

		Private _solution As Decimal
		Public Property Solution() As Decimal
			Get
				Return _solution
			End Get
			Set(ByVal value As Decimal)
				_solution = value
			End Set
		End Property

		Public Sub AddTrail(ByVal trail As Integer())
			Me._trail = trail
		End Sub

		Public Function AcquireTrail() As Integer()
			Return Me._trail
		End Function

		''' <summary>
		''' Sums the values at every trail index except the last. For addition, that sum is the
		''' solution. For subtraction, the sum replaces the first trail value and the old first
		''' value becomes the solution. Example: trail {6, 7, 8, 11} with values 4, 5, 2 sums to 11.
		''' Addition answers 11; subtraction shows 11, 5, 2 and answers 4, since 11 - 5 - 2 = 4.
		''' </summary>
		Public Sub CalculateSolution()
			Dim value As Decimal
			' Stopping at Length - 2 leaves out the final entry, so it is never used as an index
			' into Values.
			For i As Integer = 0 To Me._trail.Length - 2
				value += Me.Values(Me._trail(i))
			Next

			Me.Solution = value
			If Me.Operation = SecretTrailsOperationEnumeration.Subtraction Then
				Dim temp As Decimal = Me.Values(Me._trail(0))
				Me.Values(Me._trail(0)) = Me.Solution
				Me.Solution = temp
			End If
		End Sub

		''' <summary>
		''' Layout: operation, trailSize and solution attributes, then a values element and a trail
		''' element, each holding value children. ReadXml reads them back by position, so this order
		''' must not change.
		''' </summary>
		Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			If writer Is Nothing Then Exit Function

			writer.WriteStartElement("valueSet")
			writer.WriteAttributeString("operation", CInt(Me.Operation))
			writer.WriteAttributeString("trailSize", CInt(Me.TrailSize))
			' Decimals are written in the invariant culture so the file reads back the same
			' whatever the machine's locale.
			writer.WriteAttributeString("solution", Me.Solution.ToString(CultureInfo.InvariantCulture))

			writer.WriteStartElement("values")
			For Each value As Decimal In Me.Values
				writer.WriteElementString("value", value.ToString(CultureInfo.InvariantCulture))
			Next
			writer.WriteEndElement()

			writer.WriteStartElement("trail")
			For i As Integer = 0 To Me._trail.Length - 1
				writer.WriteElementString("value", Me._trail(i).ToString(CultureInfo.InvariantCulture))
			Next

			writer.WriteEndElement()

			writer.WriteEndElement()  'valueSet
			Return writer
		End Function

		''' <summary>
		''' Reads the attributes by position, not by name, then steps the iterator to the values
		''' element and then to the trail element.
		''' </summary>
		Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub

			Dim iter1 As XPathNodeIterator
			Dim value As Decimal
			Dim iter2 As XPathNodeIterator

			iterator.Current.MoveToFirstAttribute()
			Me.Operation = CType(CInt(iterator.Current.Value), SecretTrailsOperationEnumeration)
			iterator.Current.MoveToNextAttribute()
			Me.TrailSize = CType(CInt(iterator.Current.Value), SecretTrailsTrailSizeEnumeration)
			iterator.Current.MoveToNextAttribute()
			Me.Solution = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
			' Returns from the last attribute to the element before the iterator moves to the next
			' node.
			iterator.Current.MoveToParent()
			iterator.MoveNext()

			' Values is cleared so the loaded values replace any existing ones instead of adding
			' to them.
			Me.Values.Clear()

			iter1 = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
			If iter1.Count > 0 Then
				Do While iter1.MoveNext = True
					value = MyMath.Utilities.DecimalStringToInvariantDecimal(iter1.Current.Value)
					Me.Values.Add(value)
				Loop
			End If

			iterator.MoveNext()

			iter2 = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
			Dim value2 As Integer
			Dim i1 As Integer
			If iter2.Count > 0 Then
				Do While iter2.MoveNext = True
					value2 = MyMath.Utilities.IntegerStringToInvariantInteger(iter2.Current.Value)
					' Grows the trail one slot per element, so its length ends up equal to the
					' number of elements read. When the trail element has no children, the
					' previous trail is left as it was.
					ReDim Preserve Me._trail(i1)
					Me._trail(i1) = value2
					i1 += 1
				Loop
			End If

		End Sub

		''' <summary>
		''' MemberwiseClone is shallow: the copy shares the Values collection and the trail array
		''' with the original, so changing values in one shows in the other.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Return Me.MemberwiseClone
		End Function

	End Class
End Namespace
