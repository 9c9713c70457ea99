' Turns a list of ParseComponent entries into a parser string, evaluates it, and lays out the
' result as drawable text pieces. Data enters through ReadXml or AddParseComponents. Process first
' runs SetParseValue, which inserts implicit "*" signs, and then CalculateSolution, which
' evaluates that string with the Bestcode MathParser and formats it into Solution. SetDisplayValue
' then turns the components into DisplayComponent entries and adds "=" and the solution. Refresh
' measures each entry with a font, the SetLocation methods place them, and Draw renders them. Each
' step reads state left by the one before, so the calls must run in that order.
Imports System.Xml.XPath
Imports Bestcode.MathParser
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace AdvancedOps
''' <summary>
''' One drawable text piece of an expression: an operand, an operator symbol or the solution. It
''' keeps its own font, colour, measured size and position; position is in unzoomed pixels.
''' </summary>
Public Class DisplayComponent
    Implements ICloneable


#Region "Member Variables"
    '======================================================================
    Private _displayType As AdvancedOpsComponentTypeEnumeration
    ''' <summary>
    ''' True for the operator and "=" entries that SetDisplayValue creates. SetLocationLeft pads
    ''' these by 5 pixels on each side, and CalculateWidth counts that 10-pixel padding.
    ''' </summary>
    Private _symbol As Boolean
    Private _value As String = String.Empty
    Private _displayValue As String = String.Empty
    ''' <summary>
    ''' Nothing until Refresh runs. Measuring or drawing before then fails at Font.Name.
    ''' </summary>
    Private _font As Font
    Private _color As Color
    ''' <summary>
    ''' Width and Height are written by CalculateDimensions and read by the layout methods of
    ''' MultipleOperationsExpression.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    ''' <summary>
    ''' Left and Top are set by SetLocationLeft and SetLocationTop and shifted by the Adjust
    ''' methods; Draw scales them by zoom.
    ''' </summary>
    Private _left As Integer
    Private _top As Integer
    Private _group As Integer
    Private _level As Integer

#End Region

#Region "Properties"
    '======================================================================
    Public Property DisplayType() As AdvancedOpsComponentTypeEnumeration
        Get
            Return _displayType
        End Get

        Set(ByVal Value As AdvancedOpsComponentTypeEnumeration)
            _displayType = Value
        End Set
    End Property

    Public Property Symbol() As Boolean
        Get
            Return _symbol
        End Get

        Set(ByVal Value As Boolean)
            _symbol = Value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _value
        End Get

        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    Public Property DisplayValue() As String
        Get
            Return _displayValue
        End Get

        Set(ByVal Value As String)
            _displayValue = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return _font
        End Get

        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get

        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get

        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get

        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get

        Set(ByVal Value As Integer)
            _left = Value
        End Set

    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(value As Integer)
            _top = value
        End Set
    End Property

    Public Property Group() As Integer
        Get
            Return _group
        End Get

        Set(ByVal Value As Integer)
            _group = Value
        End Set
    End Property

    Public Property Level() As Integer
        Get
            Return _level
        End Get

        Set(ByVal Value As Integer)
            _level = Value
        End Set
    End Property

#End Region

#Region "Constructors"
    '======================================================================
    Public Sub New()
        '======================================================================
        ' Construct the DisplayComponent class.
        '======================================================================

    End Sub

    ''' <summary>
    ''' Leaves Font, Color and size unset, so Refresh must follow before the entry is measured or
    ''' drawn.
    ''' </summary>
    Public Sub New(ByVal type As AdvancedOpsComponentTypeEnumeration, ByVal value As String)

        DisplayType = type
        Me.Value = value

    End Sub

#End Region


    ''' <summary>
    ''' Stores the font and colour and then measures the text. Width and Height are only correct
    ''' after this call, and any later font change needs another Refresh.
    ''' </summary>
    Public Sub Refresh(font As Font, color As Color)
        _font = font
        _color = color

        ' Width is measured first because the height measurement passes twice that width as its
        ' layout width.
        CalculateDimensions()
    End Sub


#Region " Calculate Dimensions "
    '======================================================================
    ' CalculateDimensions
    '
    ' Purpose:
    '   Calculates dimensions
    '======================================================================
    Private Sub CalculateDimensions()
        '
        ' Calculate Width
        '
        Width = Utilities.GetStringWidthExact(Value, Font)
        '
        ' Calculate Height  (Allot twice the width for initial height)
        '
        Height = Utilities.GetStringHeight(Value, Font, CInt(Width * 2))
    End Sub
#End Region

#Region " Draw "
    '======================================================================
    ' Draw
    '
    ' Purpose:
    ' Draws the entity to the graphics object 
    '======================================================================
    Public Sub Draw(ByVal graphics As Graphics,
                    offsetLeft As Integer,
                    offsetTop As Integer,
                    zoom As Single,
                    ByVal myStringFormat As StringFormat,
                    ByVal drawKey As Boolean,
                    ByVal toPrinter As Boolean)
        ' Throws on a missing Graphics or StringFormat before any GDI+ object is created, so
        ' nothing is left undisposed on those failures.
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
        Dim brush As New SolidBrush(Me.Color)
        ' The font size and the position are both multiplied by zoom, and the offset is subtracted
        ' after scaling. For example, Left 40 at zoom 1.5 with offsetLeft 10 draws at x = 40 * 1.5
        ' - 10 = 50.
        Dim drawFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        Dim rect As RectangleF = New RectangleF(Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)
        ' Works on a clone so that setting Near alignment does not change the caller's
        ' StringFormat, which is reused for every component.
        Dim newStringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
        newStringFormat.Alignment = StringAlignment.Near
        newStringFormat.LineAlignment = StringAlignment.Near
        ' Draws at a point rather than in a rectangle, so the text is not clipped or wrapped to
        ' the measured Width and Height.
        graphics.DrawString(Me.Value, drawFont, brush, Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, newStringFormat)
        brush.Dispose()
        drawFont.Dispose()
        newStringFormat.Dispose()

    End Sub
#End Region

#Region "ICloneable Members"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the fields only, so the clone and the original share the same
        ' Font object.
        Return DirectCast(MemberwiseClone(), DisplayComponent)
    End Function

#End Region

End Class

''' <summary>
''' Holds one arithmetic expression in two forms: the ParseComponents it is built from and the
''' DisplayComponents laid out for drawing. Solution is the cached evaluated result.
''' </summary>
Public Class MultipleOperationsExpression
    Implements ICloneable

#Region "Member Variables"

    Private _pattern As String
    Private _parseValue As String
    Private _displayValue As String
    ''' <summary>
    ''' Replaced wholesale by AddParseComponents, and appended to by ReadXml.
    ''' </summary>
    Private _parseComponents As TCollection(Of ParseComponent)
    Private _displayComponents As TCollection(Of DisplayComponent)
    ''' <summary>
    ''' Either the formatted number or the text "Invalid Expression". It is written only by
    ''' CalculateSolution and read by SetDisplayValue.
    ''' </summary>
    Private _solution As String
    ''' <summary>
    ''' Used as the digits argument to Math.Round, which accepts only 0 through 28.
    ''' </summary>
    Private _maxDecimalPlaces As Integer
    ''' <summary>
    ''' Passed unchanged to Utilities.GetMultiplicationFormat to choose the multiplication symbol
    ''' that is displayed.
    ''' </summary>
    Private _multiplicationFormat As Integer

#End Region

#Region "Properties"

    Public Property Pattern As String
        Get
            Return _pattern
        End Get
        Set(value As String)
            _pattern = value
        End Set
    End Property

    Public Property ParseValue As String
        Get
            Return _parseValue
        End Get
        Set(value As String)
            _parseValue = value
        End Set
    End Property

    Public Property DisplayValue As String
        Get
            Return _displayValue
        End Get
        Set(value As String)
            _displayValue = value
        End Set
    End Property

    Public ReadOnly Property ParseComponents As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    Public ReadOnly Property DisplayComponents As TCollection(Of DisplayComponent)
        Get
            Return _displayComponents
        End Get
    End Property

    Public ReadOnly Property Solution As String
        Get
            Return _solution
        End Get

    End Property

    Public Property MaxDecimalPlaces As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property

    Public Property MultiplicationFormat As Integer
        Get
            Return _multiplicationFormat
        End Get
        Set(value As Integer)
            _multiplicationFormat = value
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Both collections start empty and non-null, so the loops in the other methods run zero times
    ''' on a new object.
    ''' </summary>
    Public Sub New()
        _parseComponents = New TCollection(Of ParseComponent)
        _displayComponents = New TCollection(Of DisplayComponent)
    End Sub

#End Region

#Region " Process "
    ''' <summary>
    ''' SetParseValue must run before CalculateSolution because the solution is computed from
    ''' ParseValue. DisplayComponents are not rebuilt here; SetDisplayValue has to be called
    ''' afterwards to show the new solution.
    ''' </summary>
    Public Sub Process()
        SetParseValue()
        CalculateSolution()
    End Sub
#End Region

    Public Sub AddParseComponents(parseComponents As TCollection(Of ParseComponent))
        ' Stores the caller's collection reference itself, so later changes by the caller show up
        ' here. ParseValue and Solution stay stale until Process runs.
        _parseComponents = parseComponents
    End Sub

#Region " Create Parse Value "
    ''' <summary>
    ''' Rebuilds ParseValue from scratch by concatenating component values and inserting "*"
    ''' wherever two terms sit side by side. For example, the components 2 ( 3 ) ( 4 ) give
    ''' "2*(3)*(4)", and ) 5 gives ")*5".
    ''' </summary>
    Public Sub SetParseValue()

        ParseValue = String.Empty

        ' [Line 1] Initialize variables
        Dim beforeExponent As Boolean = False
        Dim beforeRightParenthesis As Boolean = False
        Dim beforeRightBracket As Boolean = False
        Dim beforeRightCurlyBrace As Boolean = False

        ' [Line 2] Loop through the list of ParseComponents
        For i As Integer = 0 To ParseComponents.Count - 1 Step 1

            ' The flags record what the previous component was. beforeExponent is set by each
            ' number appended, and each right-closer flag by its own closer. Exponents,
            ' openers and operators clear them all, so nothing is inserted after an operator.
            Select Case ParseComponents(i).ParseType

                ' The exponent text follows "^" directly. Because all flags are cleared here, a
                ' number that comes next gets no "*".
                Case AdvancedOpsComponentTypeEnumeration.Exponent
                    ' [Line 101] Add the exponent symbol
                    ParseValue += "^"
                    ' [Line 102] Append the next characters.
                    ParseValue += ParseComponents(i).Value
                    ' [Line 103] Save the current variables
                    beforeExponent = False
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False

                ' Each right closer sets only its own flag, so the "*" inserted before a following
                ' opener depends on the pair. For example, "](" stays as it is but ")(" becomes
                ' ")*(".
                Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                    ' [Line 201] Case the Right Parenthesis
                    beforeRightParenthesis = True
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False
                    ' [Line 202] Append the next characters.
                    ParseValue += ParseComponents(i).Value

                Case AdvancedOpsComponentTypeEnumeration.RightBracket
                    ' [Line 201] Case the Right Bracket
                    beforeRightBracket = True
                    beforeRightParenthesis = False
                    beforeRightCurlyBrace = False
                    ' [Line 202] Append the next characters.
                    ParseValue += ParseComponents(i).Value

                Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                    ' [Line 201] Case the Right Curly Brace
                    beforeRightCurlyBrace = True
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    ' [Line 202] Append the next characters.
                    ParseValue += ParseComponents(i).Value

                ' A "*" goes in only after a number or a ")" and not after "]" or "}". The flags
                ' are then cleared so that the opener's contents start fresh.
                Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                    ' [Line 301] Check to see if the element before was a number
                    ' [Line 302] or a right parenthesis.
                    If beforeRightParenthesis OrElse beforeExponent = True Then
                        ParseValue += "*"
                        ' [Line 303] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                    Else
                        ' [Line 304] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                    End If
                    ' [Line 305] Save the current variables
                    beforeExponent = False
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.LeftBracket
                    ' [Line 301] Check to see if the element before was a number
                    ' [Line 302] or a right bracket.
                    If beforeRightBracket OrElse beforeExponent = True Then
                        ParseValue += "*"
                        ' [Line 303] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                    Else
                        ' [Line 304] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                    End If
                    ' [Line 305] Save the current variables
                    beforeExponent = False
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False

                Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                    ' [Line 301] Check to see if the element before was a number
                    ' [Line 302] or a right curly brace.
                    If beforeRightCurlyBrace OrElse beforeExponent = True Then
                        ParseValue += "*"
                        ' [Line 303] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                    Else
                        ' [Line 304] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                    End If
                    ' [Line 305] Save the current variables
                    beforeExponent = False
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False

                ' The condition is true when any of the four flags is set. Two numbers in a row,
                ' such as 2 then 3, give "2*3", and a number after any right closer also gets a
                ' "*".
                Case AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal
                    ' [Line 301] Check to see if the element before was a number
                    ' [Line 302] or a right parenthesis or a right bracket or a right curly brace.
                    If Not (beforeExponent = False AndAlso
                        beforeRightParenthesis = False AndAlso
                        beforeRightBracket = False) OrElse
                        beforeRightCurlyBrace Then
                        ParseValue += "*"
                        ' [Line 303] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                        ' beforeExponent is set after every number so that a following number or
                        ' opener gets an implicit "*".
                        beforeExponent = True
                    Else
                        ' [Line 304] Append the next characters.
                        ParseValue += ParseComponents(i).Value
                        beforeExponent = True
                    End If
                    ' [Line 305] Save the current variables
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False

                ' Operators and all other component types are appended as they are. Clearing the
                ' flags means nothing is ever inserted right after an operator.
                Case Else
                    ' [Line 401] Append the next characters.
                    ParseValue += ParseComponents(i).Value
                    ' [Line 402] Save the current variables
                    beforeExponent = False
                    beforeRightParenthesis = False
                    beforeRightBracket = False
                    beforeRightCurlyBrace = False

            End Select

        Next i

    End Sub
#End Region

#Region " Create Display Value "
    ''' <summary>
    ''' Clears and rebuilds DisplayComponents from ParseComponents and always appends an "=" entry
    ''' and a Solution entry. As a result the list has at least two entries after this runs, even
    ''' when there are no parse components. It reads Solution, so CalculateSolution must already
    ''' have run.
    ''' </summary>
    Public Sub SetDisplayValue()

        ' [Line 1] Initialize the Display Components
        DisplayComponents.Clear()

        ' [Line 2] Variable
        Dim dcom As DisplayComponent

        ' [Line 3] Loop through the list of ParseComponents
        For Each pcom As ParseComponent In Me.ParseComponents

            Select Case pcom.ParseType
                ' ExpSymbol entries make no display entry. Exponent components keep their own
                ' type, which later gives them the smaller font in Refresh.
                Case AdvancedOpsComponentTypeEnumeration.ExpSymbol
                    ' Do not display the ExpSybmol
                Case AdvancedOpsComponentTypeEnumeration.SymbolAddition
                    dcom = New DisplayComponent(pcom.ParseType, "+")
                    dcom.Symbol = True
                    DisplayComponents.Add(dcom)
                Case AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
                    dcom = New DisplayComponent(pcom.ParseType, "-")
                    dcom.Symbol = True
                    DisplayComponents.Add(dcom)
                Case AdvancedOpsComponentTypeEnumeration.SymbolDivision
                    ' Operators are shown with display glyphs from Utilities rather than their
                    ' parse values, and Symbol = True gives them the extra spacing in layout.
                    dcom = New DisplayComponent(pcom.ParseType, Utilities.GetHorizontalDivisionFormat())
                    dcom.Symbol = True
                    DisplayComponents.Add(dcom)

                Case AdvancedOpsComponentTypeEnumeration.SymbolMultiply

                    dcom = New DisplayComponent(pcom.ParseType, Utilities.GetMultiplicationFormat(MultiplicationFormat))
                    dcom.Symbol = True
                    DisplayComponents.Add(dcom)

                Case Else
                    ' Operands, brackets and exponents are shown with their parse value unchanged.
                    dcom = New DisplayComponent(pcom.ParseType, pcom.Value)
                    DisplayComponents.Add(dcom)
            End Select

        Next

        ' Add the equals sign
        dcom = New DisplayComponent(AdvancedOpsComponentTypeEnumeration.SymbolEquivalent, "=")
        dcom.Symbol = True
        DisplayComponents.Add(dcom)

        ' Add the solution
        dcom = New DisplayComponent(AdvancedOpsComponentTypeEnumeration.Solution, Solution)
        DisplayComponents.Add(dcom)

    End Sub
#End Region

#Region " Calculate Solution "
    ''' <summary>
    ''' Evaluates ParseValue into a Decimal and stores a formatted string in Solution. Any parser,
    ''' overflow or conversion failure leaves "Invalid Expression" instead. The rounding after the
    ''' Try is outside the handler, so an out-of-range MaxDecimalPlaces throws to the caller.
    ''' </summary>
    Public Sub CalculateSolution()

        ' [Line 1] Initialize the MathParser
        Dim parser As New MathParser()
        Dim value As Decimal

        Try
            ' When the parser's culture uses a comma as the decimal separator, every comma in
            ' ParseValue is replaced with a point. This also changes the stored ParseValue
            ' property.
            If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                ParseValue = ParseValue.Replace(",", ".")
            End If
            parser.Expression = ParseValue
            ' CDec converts the parser's text result using the current culture. Text it cannot
            ' convert raises InvalidCastException, which is caught below.
            value = CDec(parser.ValueAsString)
        Catch ex As ParserException
            ' [Line 101] If there is an exception, return the text, Invalid Expression
            _solution = "Invalid Expression"
            Exit Sub
        Catch ex As OverflowException
            ' [Line 101] If there is an exception, return the text, Invalid Expression
            _solution = "Invalid Expression"
            Exit Sub
        Catch ex As InvalidCastException
            ' [Line 103] If there is an exception, return the text, Invalid Expression
            _solution = "Invalid Expression"
            Exit Sub
        End Try

        ' [Line 4] If MaxDecimalPlaces was defined, then round the value
        If Utilities.GetNumberOfDecimalPlaces(value) > MaxDecimalPlaces Then
            value = Math.Round(value, MaxDecimalPlaces)
        End If

        ' [Line 5] If the answer is a decimal value, format it with the proper number of decimal places, else don't
        If Utilities.GetNumberOfDecimalPlaces(value) > 0 Then
            ' The pattern always shows at least one and at most ten decimal digits, with grouping
            ' in the current culture; for example, 1234.5 gives "1,234.5" in en-US. A whole value
            ' takes the other branch and gets no decimal point.
            _solution = value.ToString("###,##0.0#########", CultureInfo.CurrentCulture)
        Else
            _solution = value.ToString("###,##0", CultureInfo.CurrentCulture)
        End If

    End Sub

#End Region

#Region " Refresh "
    ''' <summary>
    ''' Measures every display entry. Exponents use 60% of the font size (10 pt becomes 6 pt) and
    ''' the solution uses keyColor. This must run after SetDisplayValue and before CalculateWidth,
    ''' CalculateHeight and SetLocationLeft, which all read the measured sizes.
    ''' </summary>
    Public Sub Refresh(font As Font, color As Color, keyColor As Color)
        ' [Line 1] Adjust the font size of the exponents
        Dim fontSize As Single = CSng(font.Size * 0.6)
        Dim exponentFont As New Font(font.Name, fontSize, font.Style)

        ' [Line 4] Refresh the display components.
        For Each dcom As DisplayComponent In DisplayComponents
            If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                dcom.Refresh(exponentFont, color)
            ElseIf dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                dcom.Refresh(font, keyColor)
            Else
                dcom.Refresh(font, color)
            End If
        Next

    End Sub
#End Region

#Region " Calculate Width "
    ''' <summary>
    ''' Totals the widths using the same spacing that SetLocationLeft uses, so the result matches
    ''' the laid-out span. For example, "2" (width 8), "+" (width 7) and "3" (width 8) give 8 + (7 +
    ''' 10) + 8 = 33.
    ''' </summary>
    Public Function CalculateWidth() As Integer
        Dim width As Integer
        For Each dcom As DisplayComponent In DisplayComponents
            If Not dcom.Symbol Then
                width += dcom.Width
                If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                    width += 2
                End If
            Else
                If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                    width += dcom.Width + 2
                Else
                    width += dcom.Width + 10
                End If
            End If
        Next
        Return width
    End Function
#End Region

#Region " Calculate Height "
    Public Function CalculateHeight() As Integer
        ' Uses only the first entry's height. The list is empty before SetDisplayValue has run,
        ' and indexing it then throws.
        Return DisplayComponents(0).Height
    End Function
#End Region

#Region " Set Left "
    ''' <summary>
    ''' Places the entries left to right starting at left. A symbol gets 5 pixels of padding before
    ''' and after it, and an exponent gets 2 pixels before it. With the widths 8, 7, 8 and left 0,
    ''' the lefts are 0, 13 and 25.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)
        Dim nextLeft As Integer = left
        For Each dcom As DisplayComponent In DisplayComponents
            If dcom.Symbol Then
                nextLeft += 5
                dcom.Left = nextLeft
                nextLeft += 5
            ElseIf dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                nextLeft += 2
                dcom.Left = nextLeft
            Else
                dcom.Left = nextLeft
            End If
            nextLeft += dcom.Width
        Next
    End Sub
#End Region

#Region " Set Top "
    ''' <summary>
    ''' Gives every entry the same top, including exponents.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)
        For Each dcom As DisplayComponent In DisplayComponents
            dcom.Top = top
        Next
    End Sub
#End Region

#Region " Adjust Left "
    ''' <summary>
    ''' AdjustLocationLeft and AdjustLocationTop shift every entry by the same amount, which keeps
    ''' the spacing set by the SetLocation methods.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        For Each dcom As DisplayComponent In DisplayComponents

            dcom.Left = dcom.Left + leftAdjustment

        Next
    End Sub
#End Region

#Region " Adjust Top "
    Public Sub AdjustLocationTop(topAdjustment As Integer)
        For Each dcom As DisplayComponent In DisplayComponents

            dcom.Top = dcom.Top + topAdjustment

        Next
    End Sub
#End Region

    ''' <summary>
    ''' Recolours everything except the solution, which keeps its key colour. No re-measure is
    ''' needed because colour does not affect size.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each dcom As DisplayComponent In DisplayComponents
            If Not dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                dcom.Color = newColor
            End If
        Next
    End Sub

    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each dcom As DisplayComponent In DisplayComponents
            If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                dcom.Color = keyColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Acquire functions look at the first Solution entry and return 0 when there is none, so a
    ''' real 0 cannot be told apart from a missing solution.
    ''' </summary>
    Public Function AcquireSolutionLeft() As Integer
        For Each dcom As DisplayComponent In DisplayComponents
            If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                Return dcom.Left
            End If
        Next
        Return 0
    End Function

    Public Function AcquireSolutionBottom() As Integer
        For Each dcom As DisplayComponent In DisplayComponents
            If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                Return dcom.Top + dcom.Height
            End If
        Next
        Return 0
    End Function

    Public Function AcquireSolutionWidth() As Integer
        For Each dcom As DisplayComponent In DisplayComponents
            If dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                Return dcom.Width
            End If
        Next
        Return 0
    End Function

#Region " ICloneable Members"

    ''' <summary>
    ''' MemberwiseClone copies the collection references, so both are replaced with the results of
    ''' each collection's own Clone. The strings and numbers are copied by the shallow copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' [Line 1] Create a shallow clone
        Dim exp As MultipleOperationsExpression = DirectCast(MemberwiseClone(), MultipleOperationsExpression)
        ' [Line 2] Create a deep clone for the Parse Components
        exp._parseComponents = DirectCast(ParseComponents.Clone, TCollection(Of ParseComponent))
        ' [Line 3] Create a deep clone for the Display Components
        exp._displayComponents = DirectCast(DisplayComponents.Clone, TCollection(Of DisplayComponent))
        ' [Line 4] Return the object
        Return exp
    End Function

#End Region

    ''' <summary>
    ''' Draws every entry except the solution, which is drawn only when drawKey is True. This lets
    ''' the expression be shown without its answer.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics,
                    offsetLeft As Integer,
                    offsetTop As Integer,
                    zoom As Single,
                    ByVal myStringFormat As StringFormat,
                    ByVal drawKey As Boolean,
                    ByVal toPrinter As Boolean)
        For Each dcom As DisplayComponent In DisplayComponents
            If Not dcom.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                dcom.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                If drawKey Then
                    dcom.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If
        Next
    End Sub

#Region " Save Values "

    ''' <summary>
    ''' Writes one Expression element with a ParseComponent child for each component, each carrying
    ''' the attributes "value" and "type". A null writer is returned as it is and nothing is
    ''' written.
    ''' </summary>
    Public Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If writer Is Nothing Then
        Else
            writer.WriteStartElement("Expression")

            For i As Integer = 0 To ParseComponents.Count - 1 Step 1
                writer.WriteStartElement("ParseComponent")

                ' Number values are converted with the current culture and then written in
                ' invariant form. A value that does not convert throws here.
                If ParseComponents(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberDecimal Then
                    ' [Line 51] Write a decimal as a point '.' notation
                    writer.WriteAttributeString("value", CDec(ParseComponents(i).Value).ToString(CultureInfo.InvariantCulture))
                ElseIf ParseComponents(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberInteger Then
                    writer.WriteAttributeString("value", CInt(ParseComponents(i).Value).ToString(CultureInfo.InvariantCulture))
                Else
                    ' [Line 52] Write any other ParseComponent
                    writer.WriteAttributeString("value", (ParseComponents(i).Value))
                End If

                ' CStr of the enum writes its numeric value, and ReadXml converts that text back
                ' with CType.
                writer.WriteAttributeString("type", CStr(ParseComponents(i).ParseType))

                writer.WriteEndElement()
            Next i

            writer.WriteEndElement()
        End If
        Return writer

    End Function

#End Region

#Region " Read Values "

    ''' <summary>
    ''' Reads the Expression written by WriteXml, appends the components to the existing
    ''' ParseComponents without clearing them, and runs Process. DisplayComponents are not rebuilt,
    ''' so SetDisplayValue and Refresh must follow before drawing.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)

        If iterator Is Nothing Then
        Else

            Dim pcom As ParseComponent

            ' Initialize the From and To Values
            Dim fromVal As String = String.Empty
            Dim toVal As String = String.Empty

            ' Moves onto the first selected node; the children of that node are the ParseComponent
            ' elements.
            iterator.MoveNext()

            Dim innerIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If innerIterator.Count > 0 Then
                While innerIterator.MoveNext
                    ' [Line 2] Select the children
                    Dim selectedNodes As XPathNodeIterator = innerIterator.Current.SelectChildren(XPathNodeType.Element)
                    ' [Line 4] Select the first attribute
                    selectedNodes.Current.MoveToFirstAttribute()
                    ' Attributes are read by position, not by name, so this depends on WriteXml
                    ' writing "value" before "type".
                    fromVal = selectedNodes.Current.Value

                    ' [Line 5] Select the next attribute
                    selectedNodes.Current.MoveToNextAttribute()
                    toVal = selectedNodes.Current.Value

                    '' [Line 8] Create a parse component
                    pcom = New ParseComponent()

                    '' [Line 11] Use the invariant culture (. notation) to convert as a decimal
                    If toVal = "1" Then
                        pcom.Value = CStr(Utilities.DecimalStringToInvariantDecimal(fromVal))
                    Else
                        pcom.Value = fromVal
                    End If


                    pcom.ParseType = CType(toVal, AdvancedOpsComponentTypeEnumeration)

                    ParseComponents.Add(pcom)

                End While

                ' Process runs only when at least one child element was found; otherwise
                ' ParseValue and Solution keep their earlier values.
                Process()

            End If

        End If

    End Sub

#End Region

End Class
End Namespace
