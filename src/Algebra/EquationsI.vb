Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports VisualHint.SmartPropertyGrid

Namespace Algebra
''' <summary>
''' Equations I: each exercise is an equation to solve, a pattern with the variable on the left and
''' its value on the right, such as 3 × y + 4 = 10; the variable gets its own value from the range
''' in each exercise, and that value is the answer. The options are those of Equations - Defined
''' Variable; the patterns come from the Equations I patterns file, or the default ones.
''' </summary>
Public Class EquationsI

	Inherits ExerciseSet

#Region " Properties "

	Private _expressions As New TCollection(Of EquationsExpression)
	Private _patterns As New TCollection(Of PatternItem)

	'not browsable
	Public ReadOnly Property Expressions() As TCollection(Of EquationsExpression)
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
	Public Property RangeHigh As Integer = 9

	<System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
	Public Property RangeLow As Integer = 1

	''' <summary>The decimal place counts and the exponents are text from their editors ("0|2").</summary>
	<System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverter(GetType(ConverterGeneric)),
	 System.ComponentModel.Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
	Public Property DecimalPlaces As String = CStr(0)

	<System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
	Public Property MaxDecimalPlaces As Integer = 3

	<System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverter(GetType(ConverterGeneric)),
	 System.ComponentModel.Editor(GetType(EditorExponents), GetType(System.Drawing.Design.UITypeEditor))>
	Public Property Exponents As String = CStr(2)

	''' <summary>Always empty: the grid row only holds the button that opens the patterns editor.</summary>
	<System.ComponentModel.TypeConverter(GetType(ConverterGeneric))>
	Public Property EditPatterns() As String
		Get
			Return String.Empty
		End Get
		Set
		End Set
	End Property

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property LimitNegativeSolutions As Boolean

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property LimitFractionalSolutions As Boolean

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("a", "b", "k", "n", "x", "y", "z")>
	Public Property VariableLetter As String = "y"

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property DotForMultiplication As Boolean

	<System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property PreventConsecutiveSymbols As Boolean

#End Region

#Region " Constructors "

	Public Sub New()
		ElementName = "Algebra.EquationsI"
		Name = "Equations I"
		Instructions.Text = "Solve for the variable."
		HasAnswerBank = True
		LoadPatternsCollection()
	End Sub

#End Region

#Region " Methods - Public "

	''' <summary>
	''' The rows of Equations - Defined Variable: number, label, property, feel, tag and comment.
	''' </summary>
	Public Overrides Sub GetProperties(propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim propEnum As PropertyEnumerator = GetInitialProperties(propGrid)
		Dim validValues As String = " Valid values: " & (-99).ToString("N0", CultureInfo.CurrentCulture) & " to " & (99).ToString("N0", CultureInfo.CurrentCulture)
		Dim generate As PropertyTagEnumeration = PropertyTagEnumeration.ExerciseSetGenerate
		Dim rows(,) As Object = {
			{12, "Edit Patterns", "EditPatterns", "editbutton", PropertyTagEnumeration.Refresh, "Opens the patterns editor."},
			{1, "Range High", "RangeHigh", Nothing, generate, "Sets the high end of the value range." & validValues},
			{1, "Range Low", "RangeLow", Nothing, generate, "Sets the low end of the value range." & validValues},
			{8001, "Decimals", "DecimalPlaces", Nothing, generate, "Sets the number of decimal places in the decimal values."},
			{4, "Decimals in Solution", "MaxDecimalPlaces", "editupdown", generate, "Limits the number of decimal places appearing in the solution. Valid values: 1 to 9"},
			{1, "Exponents", "Exponents", Nothing, generate, "Sets the number of exponents."},
			{2, "Limit Negative Solutions", "LimitNegativeSolutions", "checkbox", generate, "Limits negative solutions where possible."},
			{2, "Limit Fractional Solutions", "LimitFractionalSolutions", "checkbox", generate, "Limits fractional solutions where possible."},
			{1, "Variable Letter", "VariableLetter", "list", generate, "Sets the letter to represent the variable."},
			{2, "Use Dot for Multiplication", "DotForMultiplication", "checkbox", PropertyTagEnumeration.ExerciseSetUpdate, "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."},
			{2, "Prevent Consecutive Symbols", "PreventConsecutiveSymbols", "checkbox", PropertyTagEnumeration.ExerciseSetUpdate, "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"}}
		For row As Integer = 0 To rows.GetUpperBound(0)
			Dim propEnum2 As PropertyEnumerator = propGrid.AppendProperty(propEnum, CInt(rows(row, 0)), CStr(rows(row, 1)), Me, CStr(rows(row, 2)), String.Empty)
			If rows(row, 3) IsNot Nothing Then propEnum2.Property.Feel = propGrid.GetRegisteredFeel(CStr(rows(row, 3)))
			If CStr(rows(row, 3)) = "checkbox" Then propEnum2.Property.Value.Look = New PropertyCheckboxLook()
			If CStr(rows(row, 3)) = "editbutton" Then propEnum2.Property.ImageIndex = 0
			propEnum2.Property.Tag = rows(row, 4)
			propEnum2.Property.Comment = CStr(rows(row, 5))
		Next
		GetFinalProperties(propGrid)
	End Sub

	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		LoadExpressionsDisplay()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>Only the display options change: the exercises keep their values.</summary>
	Public Overrides Sub ExerciseSetUpdate()
		LoadExpressionsDisplay()
		MyBase.ExerciseSetUpdate()
	End Sub

	Public Overrides Sub SetupAfterOpen(width As Integer)
		CreateExercises()
		LoadExpressionsDisplay()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	''' <summary>
	''' Each exercise takes an active pattern at random and its own nonzero variable value (up to 11
	''' draws, as in Defined Variable). Up to 21 draws look for an equation that can be calculated
	''' within the limits (negative: the variable and the side; fractional: the side), and up to 31
	''' for one not already in the set; past those the last draw is kept and a repeat is counted.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim lowValue As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim highValue As Integer = RangeHigh
		Dim myList As List(Of String) = Patterns.Where(Function(pattern) pattern.Active).Select(Function(pattern) pattern.Value).ToList()
		If myList.Count = 0 Then myList.Add("v + n")
		Dim myExponents() As Integer = MyMath.Utilities.GetExponents(Exponents, 100)
		Dim myDecimals() As Integer = MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 100)
		DuplicateCount = 0
		Expressions.Clear()
		For i As Integer = 0 To NumberOfExercises - 1
			Dim pattern As String = myList.Item(MyRandom.Next(myList.Count))
			Dim expression As EquationsExpression = Nothing
			For counter As Integer = 0 To 30
				For counterExtra As Integer = 0 To 20
					Dim variableValue As Integer
					For counterVariable As Integer = 0 To 10
						variableValue = MyRandom.Next(lowValue, highValue + 1)
						If variableValue <> 0 Then Exit For
					Next
					expression = New EquationsExpression With {.Pattern = pattern, .MaxDecimalPlaces = MaxDecimalPlaces, .SolveForVariable = True}
					expression.ParsePattern(variableValue, lowValue, highValue, myDecimals, myExponents)
					expression.SetParseValue()
					If expression.CalculateSolution() AndAlso
					   Not (LimitNegativeSolutions AndAlso (variableValue < 0 OrElse expression.SolutionValue < 0)) AndAlso
					   Not (LimitFractionalSolutions AndAlso expression.SolutionValue <> Decimal.Truncate(expression.SolutionValue)) Then Exit For
				Next
				If Not Expressions.Any(Function(earlier) earlier.ParseValue = expression.ParseValue) Then Exit For
				If counter = 30 Then DuplicateCount += 1
			Next
			Expressions.Add(expression)
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

#End Region

#Region " Methods - Private "

	''' <summary>
	''' The patterns of the Equations I patterns file; the default ones when there is no such file,
	''' it cannot be read, it is not an "EquationsIPatterns" file or it holds no patterns.
	''' </summary>
	Private Sub LoadPatternsCollection()
		Dim filePath As String = EquationsIUtilities.VerifyFilePath(FormWorkspace.AppSettings.MyFilePaths.EquationsIPatternsFilePath)
		Dim xmlDocument As Xml.XmlDocument = If(filePath = String.Empty, Nothing, EquationsIUtilities.GetXmlDocument(filePath))
		If xmlDocument IsNot Nothing AndAlso EquationsIUtilities.FileIsMatch(xmlDocument.CreateNavigator(), "EquationsIPatterns") Then
			ReadPatternsCollection(xmlDocument.CreateNavigator().SelectDescendants("Patterns", "http://www.zallalor.com", True))
		End If
		If Patterns.Count = 0 Then _patterns = EquationsIUtilities.GetDefaultPatterns()
	End Sub

	Private Sub CreateExercises()
		Items.Clear()
		For Each expression As EquationsExpression In Expressions
			Items.Add(New EquationsIExercise(expression))
		Next
	End Sub

	''' <summary>The display options are copied onto the expressions before they are laid out.</summary>
	Private Sub LoadExpressionsDisplay()
		For Each expression As EquationsExpression In Expressions
			expression.VariableLetter = VariableLetter
			expression.DotForMultiplication = DotForMultiplication
			expression.PreventConsecutiveSymbols = PreventConsecutiveSymbols
			expression.SetDisplayValue()
		Next
	End Sub

	''' <summary>Every exercise gets the widest answer line; dimensions are calculated after it.</summary>
	Private Sub RefreshStructure()
		For Each exercise As EquationsIExercise In Items
			exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next
		Dim maxAnswerLineWidth As Integer = Items.Cast(Of Exercise)().Select(Function(exercise) exercise.AcquireAnswerLabelWidth()).DefaultIfEmpty(0).Max()
		For Each exercise As EquationsIExercise In Items
			exercise.AnswerLineWidth = maxAnswerLineWidth
			exercise.SetAnswerLineOptions(Appearance.AnswerLines)
			exercise.CalculateDimensions()
		Next
	End Sub

#End Region

#Region " Methods - Overridable "

	Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer.WriteStartElement("Patterns", "http://www.zallalor.com")
		For Each pattern As PatternItem In Patterns
			writer.WriteStartElement("Pattern")
			writer.WriteAttributeString("active", CStr(pattern.Active))
			writer.WriteAttributeString("value", pattern.Value)
			writer.WriteEndElement()
		Next
		writer.WriteEndElement()
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		For Each exercise As EquationsIExercise In Items
			writer = exercise.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		Return MyBase.WriteOptions(writer)
	End Function

	''' <summary>
	''' Properties come first, since each expression read takes MaxDecimalPlaces; saved patterns
	''' replace those of the patterns file.
	''' </summary>
	Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		Patterns.Clear()
		ReadPatternsCollection(iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True))
		Dim iteratorExercises As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
		If iteratorExercises.MoveNext() Then
			Dim iteratorExpressions As Xml.XPath.XPathNodeIterator = iteratorExercises.Current.Select("*/*")
			While iteratorExpressions.MoveNext()
				Dim expression As New EquationsExpression With {.MaxDecimalPlaces = MaxDecimalPlaces, .SolveForVariable = True}
				expression.ReadXml(iteratorExpressions)
				Expressions.Add(expression)
			End While
		End If
		MyBase.ReadElement(iterator)
	End Sub

	Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then Exit Sub
		XmlUtilities.ReadProperties(iterator, Me, "General")
		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>Adds each Pattern element (active and value attributes) of the first Patterns element.</summary>
	Private Sub ReadPatternsCollection(iteratorPatterns As Xml.XPath.XPathNodeIterator)
		If Not iteratorPatterns.MoveNext() Then Exit Sub
		Dim iterator As Xml.XPath.XPathNodeIterator = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
		While iterator.MoveNext()
			Patterns.Add(New PatternItem With {.Active = CBool(iterator.Current.GetAttribute("active", String.Empty)), .Value = iterator.Current.GetAttribute("value", String.Empty)})
		End While
	End Sub

	Public Overrides Function EditItem(item As Item) As Boolean
		Dim exercise As EquationsIExercise = TryCast(item, EquationsIExercise)
		If exercise Is Nothing OrElse Not exercise.Edit() Then Return False
		AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Answer)
		Return True
	End Function

	''' <summary>The Defined Variable patterns editor in its Equations I mode; OK regenerates the set.</summary>
	Public Overrides Function EditElement1() As Boolean
		Using form As New EquationsDefinedVariablePatternsEditor With {.SolveForVariable = True}
			form.Patterns = Patterns
			form.RangeHigh = RangeHigh
			form.RangeLow = RangeLow
			form.DecimalPlaces = DecimalPlaces
			form.MaxDecimalPlaces = MaxDecimalPlaces
			form.Exponents = Exponents
			form.VariableLetter = VariableLetter
			form.PreventConsecutiveSymbols = PreventConsecutiveSymbols
			form.DotForMultiplication = DotForMultiplication
			If form.ShowDialog() <> DialogResult.OK Then Return False
			_patterns = form.Patterns
		End Using
		ExerciseSetGenerate()
		Return True
	End Function

	Public Overrides Function Clone() As Object
		Dim copy As EquationsI = DirectCast(MemberwiseClone(), EquationsI)
		copy._expressions = DirectCast(Expressions.Clone, TCollection(Of EquationsExpression))
		copy._patterns = DirectCast(Patterns.Clone, TCollection(Of PatternItem))
		Return DirectCast(Clone(copy), EquationsI)
	End Function

#End Region

End Class
End Namespace
