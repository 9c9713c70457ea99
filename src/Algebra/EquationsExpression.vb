Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports Bestcode.MathParser
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Algebra

    ''' <summary>
    ''' One expression to evaluate, such as 3 × 4 + 2, or 3 × n + 4 when n = 2. ParseComponents
    ''' hold its parts (a variable's component holds its value); ParseValue is the text the parser
    ''' calculates; the display shows the variable's letter, then "=" and the answer line, with the
    ''' answer on the key.
    ''' </summary>
    Public Class EquationsExpression
        Implements ICloneable

#Region "Properties"
        ''' <summary>
        ''' Both collections belong to this expression; Clone gives a copy its own clones of them
        ''' and of the answer label.
        ''' </summary>
        Private _parseComponents As New TCollection(Of ParseComponent)
        Private _displayComponents As New TCollection(Of DisplayComponent)
        Private _answerLabel As New XLabel With {.DrawInRectangle = False}
        Public Property Pattern As String = String.Empty
        Public Property ParseValue As String = String.Empty
        ''' <summary>
        ''' CalculateSolution rounds to this many places and treats a negative count as 0.
        ''' </summary>
        Public Property MaxDecimalPlaces As Integer = 2
        ''' <summary>
        ''' Used only in the display; the parse text and the calculation use the variable's value.
        ''' </summary>
        Public Property VariableLetter As String = "n"
        Public Property DotForMultiplication As Boolean
        ''' <summary>
        ''' Negative numbers after a symbol are shown in parentheses: y + (-5).
        ''' </summary>
        Public Property PreventConsecutiveSymbols As Boolean
        ''' <summary>
        ''' Set only when CalculateSolution succeeds; a failed calculation leaves the earlier value
        ''' in place.
        ''' </summary>
        Public Property SolutionValue As Decimal
        ''' <summary>
        ''' The formatted value; empty when the expression cannot be calculated.
        ''' </summary>
        Public Property Answer As String = String.Empty
        ''' <summary>
        ''' Equations I: the expression is the left side of an equation whose right side is its
        ''' value (Solution), and the answer is the variable's value: 3 × y + 4 = 10, y = 2.
        ''' </summary>
        Public Property SolveForVariable As Boolean
        ''' <summary>
        ''' With SolveForVariable, the formatted value of the expression, which is the equation's
        ''' right side; it is set only then and only when the calculation succeeds.
        ''' </summary>
        Private _side As String = String.Empty

        Public ReadOnly Property ParseComponents As TCollection(Of ParseComponent)
            Get
                Return _parseComponents
            End Get
        End Property

        Public ReadOnly Property Solution As String
            Get
                Return If(SolveForVariable, _side, Answer)
            End Get
        End Property
#End Region

#Region "Parse and Calculate"
        ''' <summary>
        ''' A variable counts as an operand because its component holds a number, so it gets the
        ''' same implicit multiplication and negative enclosing as a number.
        ''' </summary>
        Private Shared Function IsOperand(ByVal type As AlgebraComponentTypeEnumeration) As Boolean
            Return type = AlgebraComponentTypeEnumeration.NumberInteger OrElse type = AlgebraComponentTypeEnumeration.NumberDecimal OrElse type = AlgebraComponentTypeEnumeration.Variable
        End Function

        Private Shared Function IsClosing(ByVal type As AlgebraComponentTypeEnumeration) As Boolean
            Return type = AlgebraComponentTypeEnumeration.RightParenthesis OrElse type = AlgebraComponentTypeEnumeration.RightBracket OrElse type = AlgebraComponentTypeEnumeration.RightCurlyBrace
        End Function

        Private Shared Function IsOpening(ByVal type As AlgebraComponentTypeEnumeration) As Boolean
            Return type = AlgebraComponentTypeEnumeration.LeftParenthesis OrElse type = AlgebraComponentTypeEnumeration.LeftBracket OrElse type = AlgebraComponentTypeEnumeration.LeftCurlyBrace
        End Function

        ''' <summary>
        ''' Fills ParseComponents from Pattern: v takes variableValue, n and d a value from low to
        ''' high (d with one of the decimal place counts), e one of the exponents; the symbols stay
        ''' and other characters are dropped.
        ''' </summary>
        Public Sub ParsePattern(ByVal variableValue As Integer, ByVal low As Integer, ByVal high As Integer, ByVal decimals() As Integer, ByVal exponents() As Integer)
            ' A symbol's index in this string picks its type from symbolTypes, so both lists must
            ' keep the same order.
            Dim symbols As String = "()[]{}*/+-"
            Dim symbolTypes As AlgebraComponentTypeEnumeration() = {AlgebraComponentTypeEnumeration.LeftParenthesis, AlgebraComponentTypeEnumeration.RightParenthesis,
                AlgebraComponentTypeEnumeration.LeftBracket, AlgebraComponentTypeEnumeration.RightBracket,
                AlgebraComponentTypeEnumeration.LeftCurlyBrace, AlgebraComponentTypeEnumeration.RightCurlyBrace,
                AlgebraComponentTypeEnumeration.SymbolMultiply, AlgebraComponentTypeEnumeration.SymbolDivision,
                AlgebraComponentTypeEnumeration.SymbolAddition, AlgebraComponentTypeEnumeration.SymbolSubtraction}
            ' Cleared first, so a second call with a new variable value gives a fresh set of parts
            ' rather than adding to the old ones.
            ParseComponents.Clear()
            For Each character As Char In Pattern
                Select Case character
                    Case "v"c
                        ParseComponents.Add(New ParseComponent(AlgebraComponentTypeEnumeration.Variable, CStr(variableValue)))
                    Case "n"c
                        ParseComponents.Add(New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, CStr(FormWorkspace.MyRandom.Next(low, high + 1))))
                    Case "d"c
                        ' decimals must hold at least one count: the counter's value Mod the
                        ' array's length picks an index inside it, and an empty array makes the
                        ' Mod throw DivideByZeroException.
                        Dim places As Integer = decimals(MyMath.Utilities.GetDecimalCounter() Mod decimals.Length)
                        ParseComponents.Add(New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, MyMath.Utilities.GetDecimalValue(FormWorkspace.MyRandom.Next(low, high + 1), places)))
                    Case "e"c
                        ' exponents is indexed the same way, also through GetDecimalCounter, and
                        ' likewise must not be empty.
                        ParseComponents.Add(New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, CStr(exponents(MyMath.Utilities.GetDecimalCounter() Mod exponents.Length))))
                    Case Else
                        ' Characters such as '=', spaces, or letters other than v, n, d and e add
                        ' nothing.
                        If symbols.IndexOf(character) >= 0 Then ParseComponents.Add(New ParseComponent(symbolTypes(symbols.IndexOf(character)), character))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Builds ParseValue: brackets and braces become parentheses, negative operands are enclosed,
        ''' exponents become ^, and an operand or closing group next to an opening group or operand
        ''' is multiplied: 2(n + 1) is 2*(n+1).
        ''' </summary>
        Public Sub SetParseValue()
            Dim text As New Text.StringBuilder()
            Dim previous As AlgebraComponentTypeEnumeration = AlgebraComponentTypeEnumeration.SymbolAddition
            Dim first As Boolean = True
            For Each component As ParseComponent In ParseComponents
                Dim type As AlgebraComponentTypeEnumeration = component.ParseType
                ' A '*' goes in when an operand or an opening follows an operand, a closing or an
                ' exponent: parts 2, (, v = 3, +, 1, ) give '2*(3+1)', and n e n drawn as 5, 2, 4
                ' give '5^2*4'.
                If Not first AndAlso (IsOperand(previous) OrElse IsClosing(previous) OrElse previous = AlgebraComponentTypeEnumeration.Exponent) AndAlso (IsOperand(type) OrElse IsOpening(type)) Then text.Append("*")
                If IsOperand(type) Then
                    ' Negative operands are enclosed, so the parser sees '3-(-5)' rather than
                    ' '3--5'.
                    text.Append(If(component.Value.StartsWith("-"), "(" & component.Value & ")", component.Value))
                ElseIf type = AlgebraComponentTypeEnumeration.Exponent Then
                    text.Append("^" & component.Value)
                ElseIf IsOpening(type) Then
                    ' Brackets and braces all become parentheses, the only grouping the parse text
                    ' uses.
                    text.Append("(")
                ElseIf IsClosing(type) Then
                    text.Append(")")
                Else
                    text.Append(component.Value)
                End If
                previous = type
                first = False
            Next
            ParseValue = text.ToString()
        End Sub

        ''' <summary>
        ''' Calculates ParseValue, rounded to MaxDecimalPlaces. False (and no Answer) when it cannot
        ''' be calculated, as with a division by zero.
        ''' </summary>
        Public Function CalculateSolution() As Boolean
            Dim parser As New MathParser()
            Dim value As Decimal
            Try
                parser.Expression = ParseValue
                ' The parser's text result is read back in the parser's own culture; Float accepts
                ' exponent notation, and a value outside Decimal's range raises OverflowException,
                ' caught below.
                value = Decimal.Parse(parser.ValueAsString, NumberStyles.Float, parser.CultureInfo)
            Catch ex As ParserException
                ' Each failure clears Answer and leaves SolutionValue, _side and the label as they
                ' were.
                Answer = String.Empty
                Return False
            Catch ex As OverflowException
                Answer = String.Empty
                Return False
            Catch ex As FormatException
                Answer = String.Empty
                Return False
            End Try
            ' Math.Round on a Decimal rounds halves to even, so 2.345 at 2 places gives 2.34 and
            ' 2.355 gives 2.36; Max keeps a negative MaxDecimalPlaces from throwing.
            value = Math.Round(value, Math.Max(0, MaxDecimalPlaces))
            SolutionValue = value
            Answer = MyMath.Utilities.FormatNumber(value, MyMath.Utilities.GetNumberOfDecimalPlaces(value), False)
            If SolveForVariable Then
                ' The roles swap: with v = 2 in 3 × v + 4, ParseValue '3*2+4' gives 10, so _side
                ' becomes '10' and Answer becomes '2', the first variable component's value, or
                ' empty when there is no variable.
                _side = Answer
                Answer = If(ParseComponents.Where(Function(component) component.ParseType = AlgebraComponentTypeEnumeration.Variable).Select(Function(component) component.Value).FirstOrDefault(), String.Empty)
            End If
            _answerLabel.Text = Answer
            Return True
        End Function
#End Region

#Region "Display"
        ''' <summary>
        ''' Builds the shown parts from ParseComponents with the current letter and symbols.
        ''' </summary>
        Public Sub SetDisplayValue()
            ' A new collection on each call, so rebuilding never adds to the old parts; Refresh
            ' must follow to pass the new parts their font and colour.
            _displayComponents = New TCollection(Of DisplayComponent)
            Dim previousIsSymbol As Boolean = False
            For Each component As ParseComponent In ParseComponents
                ' By default a part shows its own text: numbers, + and -, brackets, and an
                ' exponent's digits.
                Dim shown As String = component.Value
                Dim symbol As Boolean = False
                Select Case component.ParseType
                    Case AlgebraComponentTypeEnumeration.Variable
                        shown = VariableLetter
                    Case AlgebraComponentTypeEnumeration.SymbolMultiply
                        shown = If(DotForMultiplication, "·", "×")
                        symbol = True
                    Case AlgebraComponentTypeEnumeration.SymbolDivision
                        shown = "÷"
                        symbol = True
                    Case AlgebraComponentTypeEnumeration.SymbolAddition, AlgebraComponentTypeEnumeration.SymbolSubtraction
                        symbol = True
                    Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                        ' Only a number right after + - × ÷ is enclosed: 4 - -3 shows as 4 - (-3),
                        ' while a leading -3 stays bare.
                        If PreventConsecutiveSymbols AndAlso previousIsSymbol AndAlso shown.StartsWith("-") Then shown = "(" & shown & ")"
                End Select
                _displayComponents.Add(New DisplayComponent(component.ParseType, shown) With {.Symbol = symbol})
                ' Reset on every part, so only the part just before a number counts.
                previousIsSymbol = symbol
            Next
            ' The '=' is marked Symbol so it gets the same spacing as an operator.
            _displayComponents.Add(New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolAddition, "=") With {.Symbol = True})
            If SolveForVariable Then
                ' The side's value, then the letter set apart by spaces: 3 × y + 4 = 10      y = ___
                _displayComponents.Add(New DisplayComponent(AlgebraComponentTypeEnumeration.NumberDecimal, _side))
                _displayComponents.Add(New DisplayComponent(AlgebraComponentTypeEnumeration.Variable, Space(6) & VariableLetter) With {.Symbol = True})
                _displayComponents.Add(New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolAddition, "=") With {.Symbol = True})
            End If
            _answerLabel.Text = Answer
        End Sub

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            ' Exponents are drawn at 60% of the size: a 10-point font gives 6 points.
            Dim exponentFont As New Font(font.Name, CSng(font.Size * 0.6), font.Style)
            For Each component As DisplayComponent In _displayComponents
                component.Refresh(If(component.DisplayType = AlgebraComponentTypeEnumeration.Exponent, exponentFont, font), color)
            Next
            _answerLabel.Font = font
            _answerLabel.Color = color
            _answerLabel.KeyColor = keyColor
            ' The label is measured after its font and colours are set.
            _answerLabel.CalculateDimensions()
        End Sub

        ''' <summary>
        ''' Changes only the key colour; nothing is measured again.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            _answerLabel.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' The width the answer needs, at least that of "0000".
        ''' </summary>
        Public Function AcquireAnswerWidth() As Integer
            ' Until Refresh gives the label a font, the width is 0.
            If _answerLabel.Font Is Nothing Then Return 0
            Return Math.Max(_answerLabel.Width, CInt(StringUtilities.GetBufferedStringWidth("0000", _answerLabel.Font)))
        End Function

        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            _answerLabel.AnswerLineOptions = answerLineOptions
            ' Recomputed after the options are set, with the same '0000' minimum.
            _answerLabel.Width = AcquireAnswerWidth()
        End Sub

        Public Function CalculateWidth() As Integer
            Dim width As Integer
            For Each component As DisplayComponent In _displayComponents
                ' Each symbol adds 10: the 5 pixels SetLocationLeft leaves before it and the 5
                ' after.
                width += component.Width + If(component.Symbol, 10, 0)
            Next
            Return width + AcquireAnswerWidth()
        End Function

        Public Function CalculateHeight() As Integer
            ' The tallest of the answer label and all parts, which SetLocationTop uses to line up
            ' their bottoms.
            Dim height As Integer = _answerLabel.Height
            For Each component As DisplayComponent In _displayComponents
                height = Math.Max(height, component.Height)
            Next
            Return height
        End Function

        Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingAreaWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
            ' Parts start after the numbering area and the spacing, then run left to right.
            Dim nextLeft As Integer = left + numberingAreaWidth + spacing
            For Each component As DisplayComponent In _displayComponents
                If component.Symbol Then nextLeft += 5
                component.Left = nextLeft
                nextLeft += component.Width + If(component.Symbol, 5, 0)
            Next
            ' The answer starts where the last part ends, which after the final '=' includes its 5
            ' trailing pixels.
            _answerLabel.Left = nextLeft
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            ' Bottoms are lined up on the tallest height: with height 20, a part 14 high gets top
            ' + 6.
            Dim height As Integer = CalculateHeight()
            For Each component As DisplayComponent In _displayComponents
                ' Exponents sit raised at the top; the rest on the line.
                component.Top = If(component.DisplayType = AlgebraComponentTypeEnumeration.Exponent, top, top + height - component.Height)
            Next
            ' The answer label's bottom goes on the same line.
            _answerLabel.Top = top + height - _answerLabel.Height
        End Sub

        ''' <summary>
        ''' Shifts every part and the answer label by the same amount, keeping their spacing.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            For Each component As DisplayComponent In _displayComponents
                component.Left += leftAdjustment
            Next
            _answerLabel.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            For Each component As DisplayComponent In _displayComponents
                component.Top += topAdjustment
            Next
            _answerLabel.Top += topAdjustment
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            For Each component As DisplayComponent In _displayComponents
                ' Parts with no font are skipped.
                If component.Font IsNot Nothing Then component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            ' The answer is drawn only through the label's DrawHiddenValue, which receives
            ' drawKey.
            If _answerLabel.Font IsNot Nothing Then _answerLabel.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, _answerLabel.Color, toPrinter)
        End Sub
#End Region

#Region "Write and Read"
        ''' <summary>
        ''' Only the pattern and each component's type and value are written; the display, the
        ''' answer and settings such as MaxDecimalPlaces, VariableLetter and SolveForVariable are
        ''' not, and ReadXml calculates the answer again.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("expression")
            writer.WriteAttributeString("pattern", Pattern)
            For Each component As ParseComponent In ParseComponents
                writer.WriteStartElement("component")
                ' The type is stored as the enumeration's number in invariant-culture digits, so
                ' reordering AlgebraComponentTypeEnumeration would change what saved files mean.
                writer.WriteAttributeString("type", CInt(component.ParseType).ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("value", component.Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reads the expression element WriteXml wrote (the iterator's current node) and
        ''' calculates its answer again.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' A missing pattern attribute reads as an empty string.
            Pattern = iterator.Current.GetAttribute("pattern", String.Empty)
            ParseComponents.Clear()
            ' Every child element becomes a component, whatever its name.
            Dim children As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            While children.MoveNext()
                ParseComponents.Add(New ParseComponent(CType(CInt(children.Current.GetAttribute("type", String.Empty)), AlgebraComponentTypeEnumeration), children.Current.GetAttribute("value", String.Empty)))
            End While
            ' The calculation uses the settings this object holds now, so MaxDecimalPlaces and
            ' SolveForVariable must be set before ReadXml; the display still needs SetDisplayValue
            ' and Refresh afterwards.
            SetParseValue()
            CalculateSolution()
        End Sub
#End Region

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone shares the collections and the label, so each is replaced by its own
            ' clone to keep the copy from changing the original's parts.
            Dim copy As EquationsExpression = DirectCast(Me.MemberwiseClone(), EquationsExpression)
            copy._parseComponents = DirectCast(_parseComponents.Clone(), TCollection(Of ParseComponent))
            copy._displayComponents = DirectCast(_displayComponents.Clone(), TCollection(Of DisplayComponent))
            copy._answerLabel = DirectCast(_answerLabel.Clone(), XLabel)
            Return copy
        End Function

    End Class

    ''' <summary>
    ''' The expression of Equations - Defined Variable: an EquationsExpression holding the variable.
    ''' </summary>
    Public Class EquationsDefinedVariableExpression
        Inherits EquationsExpression
    End Class

End Namespace
