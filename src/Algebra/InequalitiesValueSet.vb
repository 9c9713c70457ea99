' Holds one generated inequality problem as numbers and symbols, turns it into ordered display
' elements for the question and for its answer, and saves and loads it as a valueSet XML element.
' CreateQuestionElements reads VariableSide, ElementOrder, Operation and the two side values,
' while CreateAnswerElements reads FinalValue, the fraction parts and the answer symbol, and first
' fixes the sign for operations 2 and 3. Both methods rebuild their collections from scratch, so
' they must run after every property they read is set, including after ReadXml. ReadXml restores
' the saved fields and derives AnswerInequalitySymbol, which WriteXml does not store.
' InequalityElement is the plain value-plus-type-tag item that both collections hold.
Option Strict On
Option Explicit On
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Namespace Algebra

	Public Class InequalitiesValueSet
		Implements ICloneable
		''' <summary>
		''' 0 puts the variable expression on the left of the symbol, and 1 puts it on the right.
		''' Any other value makes CreateQuestionElements emit neither the inequality element nor the
		''' right-hand value.
		''' </summary>
		Private _variableSide As Integer
		Private _inequalitySymbol As String = String.Empty
		Private _answerInequalitySymbol As String = String.Empty
		''' <summary>
		''' The symbol as read with the sides swapped. It is used when VariableSide is 1, and for
		''' the answer when ReadXml decides the relation flips.
		''' </summary>
		Private _reversedInequalitySymbol As String
		Private _variableLetter As String = String.Empty
		Private _operationSymbol As String = String.Empty
		Private _variable As String = String.Empty
		''' <summary>
		''' 0 and 1 render as "+" and "-" in the question. 2 is division, per the answer code, and 2
		''' and 3 trigger the sign fix and the fraction element tags.
		''' </summary>
		Private _operation As Integer
		Private _leftSideValue As Integer
		Private _rightSideValue As Integer
		Private _finalValue As Integer
        ''' <summary>
        ''' A value of 0 marks a division answer as a whole number, shown from FinalValue. Any other
        ''' value makes the answer a numerator/denominator pair.
        ''' </summary>
        Private _finalValueNumerator As Integer
        Private _finalValueDenominator As Integer
        ''' <summary>
        ''' Not written to XML. It is recomputed by SolutionIsNegative each time
        ''' CreateAnswerElements runs for operation 2 or 3.
        ''' </summary>
        Private _finalValueFractionIsNegative As Boolean
		''' <summary>
		''' 0 is variable then value, 1 is value then variable, 2 is a fraction with the value
		''' first, and 3 is a fraction with the variable first.
		''' </summary>
		Private _elementOrder As Integer
		''' <summary>
		''' Plain-text form of the answer that CreateAnswerElements builds alongside AnswerElements,
		''' for example "x &lt; 4".
		''' </summary>
		Private _answerBankSolution As String = String.Empty
		''' <summary>
		''' Both collections are cleared and refilled by the Create methods, so a collection
		''' assigned through the setter and shared elsewhere is emptied there too.
		''' </summary>
		Private _questionElements As New TCollection(Of InequalityElement)
		Private _answerElements As New TCollection(Of InequalityElement)

#Region "Property Methods"
		Public Property VariableSide() As Integer
			Get
				Return _variableSide
			End Get
			Set(ByVal value As Integer)
				_variableSide = value
			End Set
		End Property

		Public Property InequalitySymbol() As String
			Get
				Return _inequalitySymbol
			End Get
			Set(ByVal value As String)
				_inequalitySymbol = value
			End Set
		End Property

		Public Property AnswerInequalitySymbol() As String
			Get
				Return _answerInequalitySymbol
			End Get
			Set(ByVal value As String)
				_answerInequalitySymbol = value
			End Set
		End Property

        Public Property ReversedInequalitySymbol() As String
            Get
                Return _reversedInequalitySymbol
            End Get
            Set(ByVal value As String)
                _reversedInequalitySymbol = value
            End Set
        End Property

		Public Property VariableLetter() As String
			Get
				Return _variableLetter
			End Get
			Set(ByVal value As String)
				_variableLetter = value
			End Set
		End Property

		Public Property OperationSymbol() As String
			Get
				Return _operationSymbol
			End Get
			Set(ByVal value As String)
				_operationSymbol = value
			End Set
		End Property

		Public Property Variable() As String
			Get
				Return _variable
			End Get
			Set(ByVal value As String)
				_variable = value
			End Set
		End Property

		Public Property Operation() As Integer
			Get
				Return _operation
			End Get
			Set(ByVal value As Integer)
				_operation = value
			End Set
		End Property

		Public Property LeftSideValue() As Integer
			Get
				Return _leftSideValue
			End Get
			Set(ByVal value As Integer)
				_leftSideValue = value
			End Set
		End Property

		Public Property RightSideValue() As Integer
			Get
				Return _rightSideValue
			End Get
			Set(ByVal value As Integer)
				_rightSideValue = value
			End Set
		End Property

		Public Property FinalValue() As Integer
			Get
				Return _finalValue
			End Get
			Set(ByVal value As Integer)
				_finalValue = value
			End Set
		End Property

        Public Property FinalValueNumerator() As Integer
            Get
                Return _finalValueNumerator
            End Get
            Set(ByVal value As Integer)
                _finalValueNumerator = value
            End Set
        End Property

        Public Property FinalValueDenominator() As Integer
            Get
                Return _finalValueDenominator
            End Get
            Set(ByVal value As Integer)
                _finalValueDenominator = value
            End Set
        End Property

        Public Property FinalValueFractionIsNegative() As Boolean
            Get
                Return _finalValueFractionIsNegative
            End Get
            Set(ByVal value As Boolean)
                _finalValueFractionIsNegative = value
            End Set
        End Property

		Public Property ElementOrder() As Integer
			Get
				Return _elementOrder
			End Get
			Set(ByVal value As Integer)
				_elementOrder = value
			End Set
		End Property

		Public Property AnswerBankSolution() As String
			Get
                Return _answerBankSolution
			End Get
			Set(ByVal value As String)
				_answerBankSolution = value
			End Set
		End Property

		Public Property QuestionElements() As TCollection(Of InequalityElement)
			Get
				Return _questionElements
			End Get
			Set(ByVal value As TCollection(Of InequalityElement))
				_questionElements = value
			End Set
		End Property

		Public Property AnswerElements() As TCollection(Of InequalityElement)
			Get
				Return _answerElements
			End Get
			Set(ByVal value As TCollection(Of InequalityElement))
				_answerElements = value
			End Set
		End Property

#End Region

#Region "Create InequalityElements"

		''' <summary>
		''' Example: VariableSide 0, ElementOrder 0, Operation 0, LeftSideValue 3, InequalitySymbol
		''' "&lt;", RightSideValue 7 yields [x][+][3][&lt;][7]. With VariableSide 1 and reversed
		''' symbol "&gt;", it yields [7][&gt;][x][+][3], which reads as the same relation.
		''' </summary>
		Public Sub CreateQuestionElements()
			QuestionElements.Clear()
			Dim el As InequalityElement
			Dim symbol As String = String.Empty
			Select Case Operation
				Case 0
					symbol = "+"
				Case 1
					symbol = "-"
			End Select
			' The right-side value and the reversed symbol must be added before the variable
			' expression so they appear to its left.
			If Me.VariableSide = 1 Then
                el = GetNewElement(Me.RightSideValue.ToString(), "value")
                QuestionElements.Add(el)
                el = GetNewElement(Me.ReversedInequalitySymbol, "inequality")
                Me.QuestionElements.Add(el)
			End If
			Select Case Me.ElementOrder
				Case 0 'variable first
                    el = GetNewElement(Me.VariableLetter, "variable")
                    Me.QuestionElements.Add(el)
                    el = GetNewElement(symbol, "operation")
                    Me.QuestionElements.Add(el)
                    el = GetNewElement(Me.LeftSideValue.ToString(), "value")
                    Me.QuestionElements.Add(el)
				Case 1 'value first
                    el = GetNewElement(Me.LeftSideValue.ToString(), "value")
                    Me.QuestionElements.Add(el)
                    el = GetNewElement(symbol, "operation")
                    Me.QuestionElements.Add(el)
                    el = GetNewElement(Me.VariableLetter, "variable")
                    Me.QuestionElements.Add(el)
                ' Fraction layouts add no operation element. Operation 3 tags the parts as
                ' valueDenominator and variableNumerator, and operation 2 flags the value element
                ' with RequiresExactWidth.
                Case 2 'fraction, value over variable
                    If Me.Operation = 3 Then
                        el = GetNewElement(Me.LeftSideValue.ToString(), "valueDenominator")
                    Else
                        el = GetNewElement(Me.LeftSideValue.ToString(), "value")
                    End If
                    If Me.Operation = 2 Then
                        el.RequiresExactWidth = True
                    End If
                    Me.QuestionElements.Add(el)
                    If Me.Operation = 3 Then
                        el = GetNewElement(Me.VariableLetter, "variableNumerator")
                    Else
                        el = GetNewElement(Me.VariableLetter, "variable")
                    End If
                    Me.QuestionElements.Add(el)
                Case 3 'fraction, variable over value
                    If Me.Operation = 3 Then
                        el = GetNewElement(Me.VariableLetter, "variableNumerator")
                    Else
                        el = GetNewElement(Me.VariableLetter, "variable")
                    End If
                    Me.QuestionElements.Add(el)
                    If Me.Operation = 3 Then
                        el = GetNewElement(Me.LeftSideValue.ToString(), "valueDenominator")
                    Else
                        el = GetNewElement(Me.LeftSideValue.ToString(), "value")
                    End If
                    If Me.Operation = 2 Then
                        el.RequiresExactWidth = True
                    End If
                    Me.QuestionElements.Add(el)
			End Select
            ' With the variable on the left, the original symbol and the right value close the
            ' sequence.
            If Me.VariableSide = 0 Then
                el = GetNewElement(Me.InequalitySymbol, "inequality")
                Me.QuestionElements.Add(el)
                el = GetNewElement(Me.RightSideValue.ToString(), "value")
                Me.QuestionElements.Add(el)
            End If
		End Sub

        ''' <summary>
        ''' Forces a negative result when exactly one of LeftSideValue and RightSideValue is
        ''' negative. Example: Left -3, Right 12, FinalValue 4 gives FinalValue -4 and sets the
        ''' fraction flag. When the signs match, the flag is cleared, but FinalValue keeps whatever
        ''' sign it already had.
        ''' </summary>
        Private Sub SolutionIsNegative()
            Dim isNegative As Boolean
            If Utilities.IsNegative(LeftSideValue) AndAlso Not Utilities.IsNegative(RightSideValue) Then
                isNegative = True
            End If
            If Not Utilities.IsNegative(LeftSideValue) AndAlso Utilities.IsNegative(RightSideValue) Then
                isNegative = True
            End If
            If isNegative Then
                If Not Utilities.IsNegative(FinalValue) Then
                    FinalValue = Utilities.ChangePositiveToNegative(FinalValue)
                End If
                FinalValueFractionIsNegative = True
            Else
                FinalValueFractionIsNegative = False
            End If
        End Sub

		''' <summary>
		''' Builds [variable][symbol][answer], with the same text joined into AnswerBankSolution.
		''' Example for a negative division fraction with numerator 3 and denominator 4: elements
		''' [x][&lt;][-][3][4] with tags negativeSign, valueNumerator and valueDenominator, and the
		''' text "x &lt; -3/4".
		''' </summary>
		Public Sub CreateAnswerElements()
            ' The sign must be settled before any value is written below, because both FinalValue
            ' and FinalValueFractionIsNegative may change here.
            If (Operation = 2 OrElse Operation = 3) Then
                SolutionIsNegative()
            End If
            AnswerElements.Clear()
            AnswerBankSolution = String.Empty
			Dim symbol As String = String.Empty
			Dim el As InequalityElement
			el = GetNewElement(Me.VariableLetter, "variable")
			Me.AnswerElements.Add(el)
			Me.AnswerBankSolution &= Me.VariableLetter & " "
            ' A blank answer symbol falls back to the question's symbol, meaning no flip.
            If AnswerInequalitySymbol.Trim = String.Empty Then
                AnswerInequalitySymbol = Me.InequalitySymbol
            End If
            el = GetNewElement(Me.AnswerInequalitySymbol, "inequality")
            AnswerElements.Add(el)
            AnswerBankSolution &= Me.AnswerInequalitySymbol & " "
            If Operation = 2 Then 'division
                ' Only the division path distinguishes whole and fractional answers. Other
                ' operations always show FinalValue.
                If FinalValueNumerator = 0 Then 'no fraction
                    el = GetNewElement(FinalValue.ToString, "value")
                    AnswerElements.Add(el)
                    AnswerBankSolution &= FinalValue.ToString & " "
                Else
                    ' The sign is a separate element because numerator and denominator are written
                    ' as their stored values. Only the flag decides whether the fraction reads as
                    ' negative.
                    If FinalValueFractionIsNegative Then
                        el = GetNewElement("-", "negativeSign")
                        AnswerElements.Add(el)
                        AnswerBankSolution &= "-"
                    End If
                    el = GetNewElement(FinalValueNumerator.ToString, "valueNumerator")
                    AnswerElements.Add(el)
                    AnswerBankSolution &= FinalValueNumerator.ToString & "/"
                    el = GetNewElement(FinalValueDenominator.ToString, "valueDenominator")
                    AnswerElements.Add(el)
                    AnswerBankSolution &= FinalValueDenominator.ToString
                End If
            Else
                el = GetNewElement(FinalValue.ToString, "value")
                AnswerElements.Add(el)
                AnswerBankSolution &= FinalValue.ToString
            End If
		End Sub
#End Region

		''' <summary>
		''' Wraps a display string with its type tag. RequiresExactWidth stays False unless the
		''' caller sets it.
		''' </summary>
		Private Function GetNewElement(ByVal elementValue As String, ByVal elementType As String) As InequalityElement
			Dim el As New InequalityElement
			el.StringValue = elementValue
			el.ElementType = elementType
			Return el
		End Function

#Region "XML Reading and Writing Routines"

		''' <summary>
		''' Writes one valueSet element with every stored field as an attribute and returns the same
		''' writer, so calls can be chained. AnswerInequalitySymbol, FinalValueFractionIsNegative
		''' and both element collections are not written. A Nothing writer writes nothing and is
		''' returned as is.
		''' </summary>
		Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

			If writer IsNot Nothing Then
				writer.WriteStartElement("valueSet")
				writer.WriteAttributeString("variableSide", VariableSide.ToString())
				writer.WriteAttributeString("inequalitySymbol", InequalitySymbol)
                writer.WriteAttributeString("reversedInequalitySymbol", ReversedInequalitySymbol)
				writer.WriteAttributeString("variableLetter", VariableLetter)
				writer.WriteAttributeString("operationSymbol", OperationSymbol)
				writer.WriteAttributeString("variable", Variable)
				writer.WriteAttributeString("operation", Operation.ToString())
				writer.WriteAttributeString("leftSideValue", LeftSideValue.ToString())
				writer.WriteAttributeString("rightSideValue", RightSideValue.ToString())
				writer.WriteAttributeString("finalValue", FinalValue.ToString())
                writer.WriteAttributeString("finalValueNumerator", FinalValueNumerator.ToString())
                writer.WriteAttributeString("finalValueDenominator", FinalValueDenominator.ToString())
                writer.WriteAttributeString("elementOrder", ElementOrder.ToString())
                ' The attribute is named "answserBankSolution"; ApplyPropertyValue accepts this
                ' name as well as "answerBankSolution".
                writer.WriteAttributeString("answserBankSolution", AnswerBankSolution)
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		''' <summary>
		''' Expects the iterator's current node to be a valueSet element. It walks that element's
		''' attributes through the shared navigator, then moves back to the element so the caller's
		''' position is unchanged.
		''' </summary>
		Public Sub ReadXml(ByVal myIterator As Xml.XPath.XPathNodeIterator)
			If myIterator IsNot Nothing Then
				myIterator.Current.MoveToFirstAttribute()
				' Names are lowercased here and compared against lowercased constants, so
				' attribute names match regardless of case.
				ApplyPropertyValue(myIterator.Current.Name.ToLowerInvariant(), myIterator.Current.Value)
				While myIterator.Current.MoveToNextAttribute()
					ApplyPropertyValue(myIterator.Current.Name.ToLowerInvariant(), myIterator.Current.Value)
				End While
				myIterator.Current.MoveToParent()
				' The answer symbol is not saved. As when generated, it is reversed for a subtraction
				' with the value first and for a negative multiplier or divisor.
				If (Operation = 1 AndAlso ElementOrder = 1) OrElse (Operation > 1 AndAlso Utilities.IsNegative(LeftSideValue)) Then
					' Example: Operation 1, ElementOrder 1 is "5 - x < 2", which solves to "x >
					' 3". Operation 2 with LeftSideValue -2 is also flipped.
					AnswerInequalitySymbol = ReversedInequalitySymbol
				Else
					AnswerInequalitySymbol = InequalitySymbol
				End If
			End If
		End Sub

		''' <summary>
		''' Unknown attribute names are ignored. Numeric fields go through CInt, so non-numeric text
		''' in them raises a conversion error.
		''' </summary>
		Private Sub ApplyPropertyValue(ByVal propertyName As String, ByVal propertyValue As String)
			Select Case propertyName
				Case "variableSide".ToLowerInvariant()
                    VariableSide = CInt(propertyValue)
                Case "inequalitySymbol".ToLowerInvariant
                    InequalitySymbol = propertyValue
                Case "reversedInequalitySymbol".ToLowerInvariant
                    ReversedInequalitySymbol = propertyValue
                Case "variableLetter".ToLowerInvariant
                    VariableLetter = propertyValue
                Case "operationSymbol".ToLowerInvariant
                    OperationSymbol = propertyValue
                Case "variable".ToLowerInvariant()
                    Variable = propertyValue
                Case "operation".ToLowerInvariant()
                    Operation = CInt(propertyValue)
                Case "leftSideValue".ToLowerInvariant
                    LeftSideValue = CInt(propertyValue)
                Case "rightSideValue".ToLowerInvariant
                    RightSideValue = CInt(propertyValue)
                Case "finalValue".ToLowerInvariant
                    FinalValue = CInt(propertyValue)
                Case "finalValueNumerator".ToLowerInvariant
                    FinalValueNumerator = CInt(propertyValue)
                Case "finalValueDenominator".ToLowerInvariant
                    FinalValueDenominator = CInt(propertyValue)
                Case "elementOrder".ToLowerInvariant()
                    ElementOrder = CInt(propertyValue)
                Case "answerBankSolution".ToLowerInvariant(), "answserBankSolution".ToLowerInvariant()
                    AnswerBankSolution = propertyValue
                Case Else
            End Select
		End Sub

#End Region

#Region "ICloneable Members"

		''' <summary>
		''' MemberwiseClone copies every field, then both collections are replaced with clones, so
		''' the copy does not share the collection objects with the original and rebuilding one does
		''' not clear the other.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim value As InequalitiesValueSet = CType(Me.MemberwiseClone(), InequalitiesValueSet)
			value.AnswerElements = CType(Me.AnswerElements.Clone, TCollection(Of InequalityElement))
			value.QuestionElements = CType(Me.QuestionElements.Clone, TCollection(Of InequalityElement))
			Return value
		End Function

#End Region

	End Class
'*****************************INEQUALITY ELEMENT
	Public Class InequalityElement
		Implements ICloneable
		''' <summary>
		''' Display text of one token, such as a digit string, a variable letter or a symbol.
		''' </summary>
		Private _stringValue As String = String.Empty
		''' <summary>
		''' Tag used by CreateQuestionElements and CreateAnswerElements, such as "value",
		''' "variable", "operation", "inequality", "negativeSign", "valueNumerator",
		''' "valueDenominator" or "variableNumerator".
		''' </summary>
		Private _elementType As String = String.Empty
		''' <summary>
		''' Set only on the value part of an operation 2 fraction in the question.
		''' </summary>
		Private _requiresExactWidth As Boolean

#Region "Property Methods"

		Public Property StringValue() As String
			Get
				Return _stringValue
			End Get
			Set(ByVal value As String)
				_stringValue = value
			End Set
		End Property

		Public Property ElementType() As String
			Get
				Return _elementType
			End Get
			Set(ByVal value As String)
				_elementType = value
			End Set
		End Property

		Public Property RequiresExactWidth() As Boolean
			Get
				Return _requiresExactWidth
			End Get
			Set(ByVal value As Boolean)
				_requiresExactWidth = value
			End Set
		End Property

#End Region

#Region "ICloneable Members"

		''' <summary>
		''' A shallow copy is enough here, since the fields are strings and a Boolean.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Return CType(Me.MemberwiseClone(), InequalityElement)
		End Function

#End Region

    End Class

End Namespace
