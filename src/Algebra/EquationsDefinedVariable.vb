' Builds a worksheet of expressions that are all evaluated at one randomly chosen variable value,
' and exposes its settings to a property grid and to XML. GenerateNewData turns randomly picked
' active pattern strings into parse components. It retries until the limits on negative or
' fractional solutions hold and the expression differs from earlier ones. CreateExercises then
' wraps each expression in an exercise, and UpdateExerciseValues and LoadExpressionsDisplay push
' display options and render text. Expressions and Items share index order, which the display and
' layout steps rely on. Patterns are read from a settings file at construction, fall back to
' built-in defaults, and are saved and read with the document.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports VisualHint.SmartPropertyGrid

Namespace Algebra
Public Class EquationsDefinedVariable

	Inherits ExerciseSet

#Region " Variables "

	''' <summary>
	''' Generated or loaded expressions; cleared and refilled by GenerateNewData, added to by
	''' ReadExercises, and replaced by a cloned collection in Clone.
	''' </summary>
	Private _expressions As New TCollection(Of EquationsDefinedVariableExpression)
	''' <summary>
	''' Pattern strings with an active flag; only active ones are drawn from, and each character of
	''' a pattern selects a parse component type in GenerateNewData.
	''' </summary>
	Private _patterns As New TCollection(Of PatternItem)

	''' <summary>
	''' Inclusive bounds for every random integer drawn, both the variable value and the pattern
	''' numbers; the defaults give 1 to 9.
	''' </summary>
	Private _rangeHigh As Integer = 9
	Private _rangeLow As Integer = 1
	''' <summary>
	''' Kept as text and turned into a 100-entry array of place counts by
	''' MyMath.Utilities.GetDecimalPlaces when data is generated.
	''' </summary>
	Private _decimalPlaces As String = CStr(0)
	''' <summary>
	''' Copied onto every expression before generation and again before display.
	''' </summary>
	Private _maxDecimalPlaces As Integer = 3
	''' <summary>
	''' Parsed like DecimalPlaces, by GetExponents, into a 100-entry array that is read for each e
	''' in a pattern.
	''' </summary>
	Private _exponents As String = CStr(2)
	Private _editPatterns As String = String.Empty
	Private _limitNegativeSolutions As Boolean
	Private _limitFractionalSolutions As Boolean
	Private _variableLetter As String = "y"
	Private _dotForMultiplication As Boolean
	Private _preventConsecutiveSymbols As Boolean


#End Region

#Region " Properties "

	'not browsable
	Public ReadOnly Property Expressions() As TCollection(Of EquationsDefinedVariableExpression)
		Get
			Return _expressions
		End Get
	End Property

	'not browsable
	Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
		Get
			Return _patterns
		End Get
	End Property

	<System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
	Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(value As Integer)
			_rangeHigh = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
	Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(value As Integer)
			_rangeLow = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True),
	 System.ComponentModel.TypeConverter(GetType(ConverterGeneric)),
	 System.ComponentModel.Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
	Public Property DecimalPlaces() As String
		Get
			Return _decimalPlaces
		End Get
		Set(value As String)
			_decimalPlaces = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
	Public Property MaxDecimalPlaces() As Integer
		Get
			Return _maxDecimalPlaces
		End Get
		Set(value As Integer)
			_maxDecimalPlaces = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True),
	 System.ComponentModel.TypeConverter(GetType(ConverterGeneric)),
	 System.ComponentModel.Editor(GetType(EditorExponents), GetType(System.Drawing.Design.UITypeEditor))>
	Public Property Exponents() As String
		Get
			Return _exponents
		End Get
		Set(value As String)
			_exponents = value
		End Set
	End Property

	<System.ComponentModel.TypeConverter(GetType(ConverterGeneric))>
	Public Property EditPatterns() As String
		Get
			Return _editPatterns
		End Get
		Set
			' The setter discards the assigned value and always stores an empty string, so the
			' grid row holds no value of its own and only carries the button that opens the
			' patterns editor.
			value = String.Empty
			_editPatterns = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property LimitNegativeSolutions() As Boolean
		Get
			Return _limitNegativeSolutions
		End Get
		Set(value As Boolean)
			_limitNegativeSolutions = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property LimitFractionalSolutions() As Boolean
		Get
			Return _limitFractionalSolutions
		End Get
		Set(value As Boolean)
			_limitFractionalSolutions = value
		End Set
	End Property

	''' <summary>
	''' The grid offers these seven letters; the chosen one is written into the instructions and
	''' applied to each expression.
	''' </summary>
	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("a", "b", "k", "n", "x", "y", "z")>
	Public Property VariableLetter() As String
		Get
			Return _variableLetter
		End Get
		Set(value As String)
			_variableLetter = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property DotForMultiplication() As Boolean
		Get
			Return _dotForMultiplication
		End Get
		Set(value As Boolean)
			_dotForMultiplication = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property PreventConsecutiveSymbols() As Boolean
		Get
			Return _preventConsecutiveSymbols
		End Get
		Set(value As Boolean)
			_preventConsecutiveSymbols = value
		End Set
	End Property


#End Region

#Region " Constructors "

	''' <summary>
	''' Patterns are loaded here, so a new set already has a pattern list before its first
	''' generation.
	''' </summary>
	Public Sub New()
		ElementName = "Algebra.EquationsDefinedVariable"
		Name = "Equations - Defined Variable"
		Instructions.Text = "Solve for the variable."
		HasAnswerBank = True
		LoadPatternsCollection()
	End Sub

#End Region

#Region " Methods - Public "

	''' <summary>
	''' Appends this set's rows between the base class's initial and final rows; the grid writes
	''' edits back through the named properties on Me.
	''' </summary>
	Public Overrides Sub GetProperties(propGrid As PropertyGrid)

		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim propEnum As PropertyEnumerator = Nothing
		Dim propEnum2 As PropertyEnumerator = Nothing

		propEnum = GetInitialProperties(propGrid)

		propEnum2 = propGrid.AppendProperty(propEnum,
											12,
											"Edit Patterns",
											Me,
											"EditPatterns",
											String.Empty)

		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		propEnum2.Property.ImageIndex = 0
		propEnum2.Property.Tag = PropertyTagEnumeration.Refresh
		propEnum2.Property.Comment = "Opens the patterns editor."

		' Built with the current culture so that the range shown, for example -99 to 99, matches
		' the PropertyValidatorMinMax bounds on RangeHigh and RangeLow.
		Dim validValues As String = (-99).ToString("N0", CultureInfo.CurrentCulture) &
									" to " &
									(99).ToString("N0", CultureInfo.CurrentCulture)

		propEnum2 = propGrid.AppendProperty(propEnum,
											1,
											"Range High",
											Me,
											"RangeHigh",
											String.Empty)

		propEnum2.Property.Comment = "Sets the high end of the value range." & " Valid values: " & validValues
		' Rows tagged ExerciseSetGenerate hold settings that GenerateNewData reads, while the two
		' display options below carry ExerciseSetUpdate, matching the lighter path that only
		' reapplies display settings.
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnum2 = propGrid.AppendProperty(propEnum,
											1,
											"Range Low",
											Me,
											"RangeLow",
											String.Empty)

		propEnum2.Property.Comment = "Sets the low end of the value range." & " Valid values: " & validValues
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnum2 = propGrid.AppendProperty(propEnum,
											8001,
											"Decimals",
											Me,
											"DecimalPlaces",
											String.Empty)
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnum2.Property.Comment = "Sets the number of decimal places in the decimal values."

		propEnum2 = propGrid.AppendProperty(propEnum,
											4,
											"Decimals in Solution",
											Me,
											"MaxDecimalPlaces",
											String.Empty)
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		propEnum2.Property.Comment = "Limits the number of decimal places appearing in the solution." & " Valid values: 1 to 9"
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnum2 = propGrid.AppendProperty(propEnum,
											1,
											"Exponents",
											Me,
											"Exponents",
											String.Empty)
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnum2.Property.Comment = "Sets the number of exponents."

		propEnum2 = propGrid.AppendProperty(propEnum,
											2,
											"Limit Negative Solutions",
											Me,
											"LimitNegativeSolutions",
											String.Empty)
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum2.Property.Value.Look = New PropertyCheckboxLook()
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnum2.Property.Comment = "Limits negative solutions where possible."

		propEnum2 = propGrid.AppendProperty(propEnum,
											2,
											"Limit Fractional Solutions",
											Me,
											"LimitFractionalSolutions",
											String.Empty)
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum2.Property.Value.Look = New PropertyCheckboxLook()
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnum2.Property.Comment = "Limits fractional solutions where possible."

		propEnum2 = propGrid.AppendProperty(propEnum,
											1,
											"Variable Letter",
											Me,
											"VariableLetter",
											String.Empty)
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("list")
		propEnum2.Property.Comment = "Sets the letter to represent the variable."
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propEnum2 = propGrid.AppendProperty(propEnum,
											2,
											"Use Dot for Multiplication",
											Me,
											"DotForMultiplication",
											String.Empty)
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum2.Property.Value.Look = New PropertyCheckboxLook()
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		propEnum2.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."

		propEnum2 = propGrid.AppendProperty(propEnum,
											2,
											"Prevent Consecutive Symbols",
											Me,
											"PreventConsecutiveSymbols",
											String.Empty)
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum2.Property.Value.Look = New PropertyCheckboxLook()
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		propEnum2.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"

		GetFinalProperties(propGrid)

	End Sub

#End Region

#Region " Methods - Protected "

#End Region

#Region " Methods - Friend "

#End Region

#Region " Methods - Private "

	''' <summary>
	''' Each failure point falls back to GetDefaultPatterns: an empty verified path, a document that
	''' cannot be loaded, a file that does not match EquationsIPatterns, or a file that yields no
	''' patterns.
	''' </summary>
	Private Sub LoadPatternsCollection()

		Dim filePath As String = EquationsIUtilities.VerifyFilePath(FormWorkspace.AppSettings.MyFilePaths.DefinedVariablePatternsFilePath)
		If filePath = String.Empty Then
			_patterns = EquationsIUtilities.GetDefaultPatterns()
			Exit Sub
		End If

		Dim xmlDocument As New Xml.XmlDocument()
		xmlDocument = EquationsIUtilities.GetXmlDocument(filePath)
		If xmlDocument Is Nothing Then
			_patterns = EquationsIUtilities.GetDefaultPatterns()
			Exit Sub
		End If

		Dim navigator As Xml.XPath.XPathNavigator = xmlDocument.CreateNavigator()
		If Not EquationsIUtilities.FileIsMatch(navigator, "EquationsIPatterns") Then
			_patterns = EquationsIUtilities.GetDefaultPatterns()
			Exit Sub
		End If

		Dim iteratorPatterns As Xml.XPath.XPathNodeIterator = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
		' Moves to the first Patterns element found; its element children are the individual
		' pattern entries.
		iteratorPatterns.MoveNext()
		iteratorPatterns = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
		If iteratorPatterns.Count > 0 Then
			Dim mypattern As PatternItem
			Do While iteratorPatterns.MoveNext()
				mypattern = New PatternItem
				' Attributes are read by position, the first as the active flag and the second as
				' the pattern text, which is the order WritePatternsCollection writes them in;
				' CBool accepts the True or False text that CStr produced.
				iteratorPatterns.Current.MoveToFirstAttribute()
				mypattern.Active = CBool(iteratorPatterns.Current.Value)
				iteratorPatterns.Current.MoveToNextAttribute()
				mypattern.Value = iteratorPatterns.Current.Value
				Patterns.Add(mypattern)
				' Returns from the attribute to the element so the iterator can move on to the
				' next sibling.
				iteratorPatterns.Current.MoveToParent()
			Loop
		End If

		' A file that has a Patterns element but no entries also falls back to the defaults.
		If Patterns.Count = 0 Then _patterns = EquationsIUtilities.GetDefaultPatterns()

	End Sub

	''' <summary>
	''' Full regeneration: new random data, fresh exercise objects around it, display options, then
	''' rendered text, before the base class runs its own step.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		UpdateExerciseValues()
		LoadExpressionsDisplay()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Keeps the current expressions and exercises and only reapplies display options and text, so
	''' the numbers stay the same.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		UpdateExerciseValues()
		LoadExpressionsDisplay()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' After a document is read, Expressions are already filled by ReadExercises, so exercises are
	''' built around them and laid out without drawing new numbers.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(width As Integer)
		CreateExercises()
		UpdateExerciseValues()
		LoadExpressionsDisplay()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub GenerateNewData()

		Dim lowValue As Integer = RangeLow
		Dim highValue As Integer = RangeHigh
		' The low bound is passed through CheckMinValue together with the high bound before any
		' draw uses it.
		lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

		Dim solutionFound As Boolean
		Dim counter As Integer
		Dim myList As New ArrayList
		Dim mypattern As PatternItem
		' Only active patterns are candidates; if none are active, the single pattern n + v is
		' used so generation never runs on an empty list.
		For Each mypattern In Patterns
			If mypattern.Active = True Then myList.Add(mypattern.Value)
		Next
		If myList.Count = 0 Then myList.Add("n + v")

		Expressions.Clear()
		Dim indexPattern As Integer
		Dim expression As EquationsDefinedVariableExpression
		Dim i As Integer
		' Each exercise gets one pattern picked at random from the candidates, so a pattern can
		' repeat across exercises.
		For i = 0 To NumberOfExercises - 1
			expression = New EquationsDefinedVariableExpression
			expression.MaxDecimalPlaces = MaxDecimalPlaces
			indexPattern = MyRandom.Next(myList.Count)
			expression.Pattern = CStr(myList.Item(indexPattern))
			Expressions.Add(expression)
		Next

		' Both arrays hold 100 entries and are indexed by the value that GetDecimalCounter
		' returns.
		Dim myExponents() As Integer = MyMath.Utilities.GetExponents(Exponents, 100)
		Dim myDecimals() As Integer = MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 100)
		Dim character As String = String.Empty
		Dim decimalText As String = String.Empty
		Dim exponentText As String = String.Empty
		Dim parseComponent As ParseComponent
		DuplicateCount = 0
		Dim variableValue As Integer
		' Up to 11 draws are made to get a nonzero value; with a range of 0 to 0, or 11 zero draws
		' in a row, the value stays 0. The upper bound of Next is exclusive, hence highValue + 1.
		For counterVariable As Integer = 0 To 10
			variableValue = MyRandom.Next(lowValue, highValue + 1)
			If variableValue <> 0 Then Exit For
		Next
		' All exercises share this one value, so the instructions name it, for example Evaluate
		' each expression when y = 4.
		Instructions.Text = "Evaluate each expression when " & VariableLetter & " = " & CStr(variableValue) & "."
		Dim hasDivision As Boolean
		Dim counterExtra As Integer
		For indexExpression = 0 To Expressions.Count - 1
			expression = Expressions.Item(indexExpression)
			' When the pattern contains a division sign, the n and d values also get the same
			' up-to-11-draw nonzero retry.
			If expression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then hasDivision = True Else hasDivision = False
			counter = 0
			' Outer loop: up to 31 tries to make this expression differ from every earlier one.
			Do

				counterExtra = 0
				' Inner loop: up to 21 builds of the expression, stopping at the first whose
				' solution passes the negative and fractional limits; if none passes, the last
				' build is kept.
				Do

					' Components from a previous attempt are dropped so each attempt rebuilds the
					' whole expression.
					expression.ParseComponents.Clear()

					' Each character maps to one component; for example, n + v with a draw of 6
					' and a variable of 4 gives NumberInteger 6, SymbolAddition and Variable 4,
					' with the spaces skipped.
					For indexCharacter = 0 To expression.Pattern.Length - 1
						character = expression.Pattern.Substring(indexCharacter, 1)

						Select Case character

							' Equals signs and spaces produce no component, and any other
							' character not listed here is ignored as well.
							Case "=", " "

							Case "v"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, CStr(variableValue))
								expression.ParseComponents.Add(parseComponent)

							Case "n" 'Integer
								Dim numberValue As Integer
								If hasDivision Then
									For counterInteger As Integer = 0 To 10
										numberValue = MyRandom.Next(lowValue, highValue + 1)
										If numberValue <> 0 Then Exit For
									Next
								Else
									numberValue = MyRandom.Next(lowValue, highValue + 1)
								End If
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, CStr(numberValue))
								expression.ParseComponents.Add(parseComponent)

							Case "d" 'Decimal
								Dim decimalValueInteger As Integer
								If hasDivision Then
									For counterDecimal As Integer = 0 To 10
										decimalValueInteger = MyRandom.Next(lowValue, highValue + 1)
										If decimalValueInteger <> 0 Then Exit For
									Next
								Else
									decimalValueInteger = MyRandom.Next(lowValue, highValue + 1)
								End If
								Dim decimalValue As Integer = myDecimals(MyMath.Utilities.GetDecimalCounter())
								' GetDecimalValue scales the drawn integer down by the chosen
								' number of places, so a draw of 7 with 2 places becomes 0.07.
								decimalText = GetDecimalValue(decimalValueInteger, decimalValue)
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, decimalText)
								expression.ParseComponents.Add(parseComponent)

							Case "e"
								exponentText = CStr(myExponents(MyMath.Utilities.GetDecimalCounter()))
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, exponentText)
								expression.ParseComponents.Add(parseComponent)

							Case "("
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, character)
								expression.ParseComponents.Add(parseComponent)

							Case ")"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, character)
								expression.ParseComponents.Add(parseComponent)

							Case "*"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, character)
								expression.ParseComponents.Add(parseComponent)

							Case "/"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, character)
								expression.ParseComponents.Add(parseComponent)

							Case "+"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, character)
								expression.ParseComponents.Add(parseComponent)

							Case "-"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, character)
								expression.ParseComponents.Add(parseComponent)

							Case "["
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, character)
								expression.ParseComponents.Add(parseComponent)

							Case "]"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, character)
								expression.ParseComponents.Add(parseComponent)

							Case "{"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, character)
								expression.ParseComponents.Add(parseComponent)

							Case "}"
								parseComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, character)
								expression.ParseComponents.Add(parseComponent)

						End Select

					Next

					expression.SetParseValue()

					' SetParseValue and CalculateSolution run on the freshly built components; a
					' False result rejects this attempt, which counts toward the 21.
					Dim validCalculation As Boolean = expression.CalculateSolution()
					If validCalculation Then
						Dim validSolution As Boolean = True
						If LimitNegativeSolutions Then
							If expression.SolutionValue < 0 Then validSolution = False
						End If
						If validSolution AndAlso LimitFractionalSolutions Then
							' Truncate drops the fraction toward zero, so 2.5 leaves 0.5 and -2.5
							' leaves -0.5; any nonzero remainder rejects the solution.
							Dim integerValue As Decimal = Decimal.Truncate(expression.SolutionValue)
							If expression.SolutionValue - integerValue <> 0 Then validSolution = False
						End If
						If validSolution Then Exit Do 'valid solution found
					End If
					counterExtra += 1
				Loop While counterExtra <= 20

				'check for duplicate expression
				For indexCheckExpression = 0 To indexExpression - 1
					' Here solutionFound means a duplicate was found: two expressions match only
					' when they have the same number of components and every component value is
					' equal, in order.
					If expression.ParseComponents.Count = Expressions.Item(indexCheckExpression).ParseComponents.Count Then
						solutionFound = True
						For counterInner = 0 To expression.ParseComponents.Count - 1
							If expression.ParseComponents.Item(counterInner).Value <> Expressions.Item(indexCheckExpression).ParseComponents.Item(counterInner).Value Then
								solutionFound = False
								Exit For
							End If
						Next
						If solutionFound = True Then Exit For
					Else
						solutionFound = False
					End If
				Next
				If solutionFound = False Then 'no duplicate expression found 
					Exit Do
				Else
					' With a single-value range, duplicates are likely, so the search stops after
					' 11 attempts and the duplicate is counted.
					If lowValue = highValue And counter = 10 Then
						DuplicateCount += 1
						Exit Do
					Else
						' On the last attempt the duplicate is kept and counted; the loop then
						' ends because the counter passes 30.
						If counter = 30 Then
							DuplicateCount += 1
						Else
							expression.ParseComponents.Clear()
						End If
					End If
				End If

				counter += 1
			Loop While counter <= 30

		Next

		'show duplicates
		If DuplicateCount > 0 Then
			' Any kept duplicate turns on the duplicate display flag; a run without duplicates
			' leaves the flag as it was.
			ShowDuplicates = True
		End If

	End Sub

	''' <summary>
	''' Computes value times 0.1 to the power decimalPlace as a Decimal, then formats it with that
	''' many places; for example, a value of -3 with 1 place gives -0.3.
	''' </summary>
	Private Shared Function GetDecimalValue(value As Integer, decimalPlace As Integer) As String
		Dim valueDecimal As Decimal = CDec((0.1 ^ decimalPlace))
		Dim decVal As Decimal = value * valueDecimal
		Return MyMath.Utilities.FormatNumber(decVal, decimalPlace, False)
	End Function

	''' <summary>
	''' Rebuilds Items from scratch with one exercise per expression, in the same order, which
	''' LoadExpressionsDisplay relies on when it pairs them by index.
	''' </summary>
	Private Sub CreateExercises()

		Items.Clear()
		Dim exercise As EquationsDefinedVariableExercise
		For Each expression As EquationsDefinedVariableExpression In Expressions
			exercise = New EquationsDefinedVariableExercise(expression)
			Items.Add(exercise)
		Next

	End Sub

	''' <summary>
	''' The structure refresh runs after the base refresh, so formats, numbering and answer lines
	''' are reapplied on top of it.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	''' <summary>
	''' Copies the three display options onto each expression and leaves every number unchanged.
	''' </summary>
	Private Sub UpdateExerciseValues()
		For Each expression As EquationsDefinedVariableExpression In Expressions
			expression.VariableLetter = VariableLetter
			expression.DotForMultiplication = DotForMultiplication
			expression.PreventConsecutiveSymbols = PreventConsecutiveSymbols
		Next
	End Sub

	''' <summary>
	''' Rendering needs MaxDecimalPlaces set first; the second loop then gives each exercise the
	''' expression at the same index, which assumes Items and Expressions have the same count and
	''' order.
	''' </summary>
	Private Sub LoadExpressionsDisplay()
		Dim expression As EquationsDefinedVariableExpression
		For Each expression In Expressions
			expression.MaxDecimalPlaces = MaxDecimalPlaces
			expression.SetDisplayValue()
		Next
		Dim exercise As EquationsDefinedVariableExercise
		Dim counter As Integer
		For Each exercise In Items
			exercise.Expression = Expressions.Item(counter)
			counter += 1
		Next
	End Sub

	''' <summary>
	''' Formats and numbers are applied before SetAnswerLines and CalculateDimensions, so dimensions
	''' are computed with the final fonts and answer line width.
	''' </summary>
	Private Sub RefreshStructure()
		Dim exercise As EquationsDefinedVariableExercise
		For Each exercise In Items
			exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next
		SetAnswerLines()
		For Each exercise In Items
			exercise.CalculateDimensions()
		Next
	End Sub

	''' <summary>
	''' Two passes: the first finds the widest answer label and the second gives every exercise that
	''' width, so the answer lines line up; labels of 40, 55 and 48 all get 55.
	''' </summary>
	Private Sub SetAnswerLines()
		Dim exercise As Exercise
		Dim maxAnswerLineWidth As Integer
		For Each exercise In Items
			Dim answerLabelWidth As Integer = exercise.AcquireAnswerLabelWidth()
			If answerLabelWidth > maxAnswerLineWidth Then maxAnswerLineWidth = answerLabelWidth
		Next
		For Each exercise In Items
			exercise.AnswerLineWidth = maxAnswerLineWidth
			exercise.SetAnswerLineOptions(Appearance.AnswerLines)
		Next
	End Sub

#End Region

#Region " Methods - Overridable "

	''' <summary>
	''' Inside the set's element, writes the general properties, the patterns, the base class
	''' content and an Exercises element with one entry per exercise; ReadElement reads the same
	''' parts back.
	''' </summary>
	Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = WritePatternsCollection(writer)
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		For Each item As Item In Items
			' DirectCast throws if Items holds any other item type.
			Dim exercise As EquationsDefinedVariableExercise = DirectCast(item, EquationsDefinedVariableExercise)
			writer = exercise.WriteXml(writer)
		Next
		writer.WriteEndElement()
		' The first end closes Exercises and the second closes the set's element.
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Options carry only the general properties and the base options, not patterns or exercises.
	''' </summary>
	Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function

	Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		' Patterns and Exercises are found as descendants of the current node, in the layout that
		' WriteElement produces.
		Dim iteratorPatterns As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
		ReadPatternsCollection(iteratorPatterns)
		Dim iteratorExercises As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
		ReadExercises(iteratorExercises)
		MyBase.ReadElement(iterator)
	End Sub

	Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>
	''' Each pattern is one element with active written before value; LoadPatternsCollection and
	''' ReadPatternsCollection read the attributes in that order.
	''' </summary>
	Private Function WritePatternsCollection(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		writer.WriteStartElement("Patterns", "http://www.zallalor.com")
		For Each pattern As PatternItem In Patterns
			writer.WriteStartElement("Pattern")
			writer.WriteAttributeString("active", CStr(pattern.Active))
			writer.WriteAttributeString("value", pattern.Value)
			writer.WriteEndElement()
		Next
		writer.WriteEndElement()
		Return writer
	End Function

	Private Sub ReadPatternsCollection(iteratorPatterns As Xml.XPath.XPathNodeIterator)
		If iteratorPatterns Is Nothing Then Exit Sub
		' The current patterns are cleared before reading, so the document's list replaces them.
		Patterns.Clear()
		iteratorPatterns.MoveNext()
		iteratorPatterns = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
		If iteratorPatterns.Count > 0 Then
			Dim pattern As PatternItem
			Do While iteratorPatterns.MoveNext()
				Dim iterator As Xml.XPath.XPathNodeIterator = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
				pattern = New PatternItem
				iterator.Current.MoveToFirstAttribute()
				pattern.Active = CBool(iterator.Current.Value)
				iterator.Current.MoveToNextAttribute()
				pattern.Value = iterator.Current.Value
				Patterns.Add(pattern)
			Loop
		End If
	End Sub

	''' <summary>
	''' Each expression read gets MaxDecimalPlaces first and is then added to Expressions;
	''' SetupAfterOpen later builds exercises around them.
	''' </summary>
	Private Sub ReadExercises(iteratorExercises As Xml.XPath.XPathNodeIterator)
		iteratorExercises.MoveNext()
		iteratorExercises = iteratorExercises.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
		If iteratorExercises.Count > 0 Then
			While iteratorExercises.MoveNext
				Dim iteratorNode As Xml.XPath.XPathNodeIterator = iteratorExercises.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
				Dim expression As EquationsDefinedVariableExpression
				While iteratorNode.MoveNext
					expression = New EquationsDefinedVariableExpression
					expression.MaxDecimalPlaces = MaxDecimalPlaces
					expression.ReadXml(iteratorNode)
					Expressions.Add(expression)
				End While
			End While
		End If
	End Sub

	''' <summary>
	''' Returns True only when the item is an exercise of this set and its editor reports a change;
	''' the answer bank entry at the exercise's index then takes the new solution.
	''' </summary>
	Public Overrides Function EditItem(item As Item) As Boolean
		If item Is Nothing Then Return False
		If item.ItemType = ItemTypeEnumeration.Exercise Then
			Dim exercise As EquationsDefinedVariableExercise = TryCast(item, EquationsDefinedVariableExercise)
			If exercise IsNot Nothing Then
				If exercise.Edit Then
					AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)
					Return True
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' The editor receives all generation and display settings, but on OK only the edited pattern
	''' list is taken back, followed by a full regeneration; any other result skips regeneration and
	''' returns False.
	''' </summary>
	Public Overrides Function EditElement1() As Boolean

		Using form As New EquationsDefinedVariablePatternsEditor
			form.Patterns = Patterns
			form.RangeHigh = RangeHigh
			form.RangeLow = RangeLow
			form.DecimalPlaces = DecimalPlaces
			form.MaxDecimalPlaces = MaxDecimalPlaces
			form.Exponents = Exponents
			form.LimitFractionalSolutions = LimitFractionalSolutions
			form.LimitNegativeSolutions = LimitNegativeSolutions
			form.VariableLetter = VariableLetter
			form.PreventConsecutiveSymbols = PreventConsecutiveSymbols
			form.DotForMultiplication = DotForMultiplication
			Dim result As DialogResult = form.ShowDialog()
			If result = DialogResult.OK Then
				_patterns = form.Patterns
				ExerciseSetGenerate()
				Return True
			End If
		End Using

		Return False
	End Function

	''' <summary>
	''' MemberwiseClone shares the collection references, so both collections are cloned and
	''' assigned to the copy before the copy is handed to the inherited Clone overload that takes an
	''' object.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim copy As EquationsDefinedVariable = DirectCast(MemberwiseClone(), EquationsDefinedVariable)
		'create new instances for reference types
		copy._expressions = DirectCast(Expressions.Clone, TCollection(Of EquationsDefinedVariableExpression))
		copy._patterns = DirectCast(Patterns.Clone, TCollection(Of PatternItem))
		copy = DirectCast(Clone(copy), EquationsDefinedVariable)
		Return copy
	End Function

#End Region

#Region " Methods - MustOverride "

#End Region

End Class
End Namespace
