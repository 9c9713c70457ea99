Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Money

    ''' <summary>
    ''' One amount of money, written in standard form ($12.34) and in words (twelve dollars and
    ''' thirty-four cents). Only the amount is saved; the rest comes from the activity's settings.
    ''' </summary>
    Public Class MoneyInWordsValueSet
        Implements ICloneable

#Region "Properties"

        Private _number As Decimal
        Public Property Number() As Decimal
            Get
                Return _number
            End Get
            Set(ByVal value As Decimal)
                _number = value
            End Set
        End Property

        Private _task As Integer
        ''' <summary>
        ''' 0 standard to words, 1 words to standard (MoneyInWordsTaskEnumeration).
        ''' </summary>
        Public Property Task() As Integer
            Get
                Return _task
            End Get
            Set(ByVal value As Integer)
                _task = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses both the symbol in Standard and the unit and cent names in Words. Any value
        ''' outside the four named cases takes the system currency format and dollar names.
        ''' </summary>
        Private _currency As MoneyInWordsCurrencyEnumeration
        Public Property Currency() As MoneyInWordsCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal value As MoneyInWordsCurrencyEnumeration)
                _currency = value
            End Set
        End Property

        ''' <summary>
        ''' Adds "and" after "hundred" only when tens or units follow, as in "two hundred and five".
        ''' </summary>
        Private _conjunctionHundreds As Boolean
        Public Property ConjunctionHundreds() As Boolean
            Get
                Return _conjunctionHundreds
            End Get
            Set(ByVal value As Boolean)
                _conjunctionHundreds = value
            End Set
        End Property

        ''' <summary>
        ''' Joins the whole units and the cents with " and " instead of a plain space. It has no
        ''' effect when only one of the two is written.
        ''' </summary>
        Private _conjunctionDecimals As Boolean
        Public Property ConjunctionDecimals() As Boolean
            Get
                Return _conjunctionDecimals
            End Get
            Set(ByVal value As Boolean)
                _conjunctionDecimals = value
            End Set
        End Property

        ''' <summary>
        ''' Standard and Words are set only by CalculateSolution and stay empty until it runs.
        ''' </summary>
        Private _standard As String = String.Empty
        Public ReadOnly Property Standard() As String
            Get
                Return _standard
            End Get
        End Property

        Private _words As String = String.Empty
        Public ReadOnly Property Words() As String
            Get
                Return _words
            End Get
        End Property

        ''' <summary>
        ''' True when the words are given and the standard form is the answer.
        ''' </summary>
        Public ReadOnly Property SolutionIsNumber() As Boolean
            Get
                Return Task = MoneyInWordsTaskEnumeration.WordsToStandard
            End Get
        End Property

#End Region

#Region "Methods"

        Public Sub CalculateSolution()
            ' Case Else covers System Default: the system's own currency format takes the place of
            ' a fixed symbol.
            Dim amount As String = MyMath.Utilities.NumberToCurrencyFormat(Number)
            Select Case Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    _standard = "$" & amount
                Case MoneyInWordsCurrencyEnumeration.Pound
                    _standard = "£" & amount
                Case MoneyInWordsCurrencyEnumeration.EuroPreceding
                    _standard = "€" & amount
                Case MoneyInWordsCurrencyEnumeration.EuroTrailing
                    _standard = amount & " €"
                Case Else
                    _standard = MyMath.Utilities.NumberToSystemCurrencyFormat(Number)
            End Select

            ' Splits 12.34 into whole 12 and cents 34. Decimal.Round without a mode rounds half to
            ' even, so 12.345 gives 34 cents and 12.355 gives 36.
            Dim whole As Long = CLng(Decimal.Truncate(Number))
            Dim cents As Long = CLng(Decimal.Round((Number - whole) * 100))
            Dim unitName As String
            Dim centName As String
            Select Case Currency
                Case MoneyInWordsCurrencyEnumeration.Pound
                    ' Each name agrees with its own count: 1 takes the singular, and every other
                    ' count, 0 included, takes the plural.
                    unitName = If(whole = 1, "pound", "pounds")
                    centName = If(cents = 1, "penny", "pence")
                Case MoneyInWordsCurrencyEnumeration.EuroPreceding, MoneyInWordsCurrencyEnumeration.EuroTrailing
                    unitName = If(whole = 1, "euro", "euros")
                    centName = If(cents = 1, "cent", "cents")
                Case Else
                    unitName = If(whole = 1, "dollar", "dollars")
                    centName = If(cents = 1, "cent", "cents")
            End Select

            ' Three forms result. 0.50 gives "fifty cents" with no whole part; 7.00 gives "seven
            ' dollars", and 0 gives "zero dollars"; 12.34 gives "twelve dollars and thirty-four
            ' cents" with ConjunctionDecimals, or the same without "and".
            If whole = 0 AndAlso cents > 0 Then
                _words = ToWords(cents) & " " & centName
            ElseIf cents = 0 Then
                _words = ToWords(whole) & " " & unitName
            Else
                _words = ToWords(whole) & " " & unitName & If(ConjunctionDecimals, " and ", " ") & ToWords(cents) & " " & centName
            End If
        End Sub

        ''' <summary>
        ''' A whole number in words: 1234 gives "one thousand two hundred thirty-four", or "one
        ''' thousand two hundred and thirty-four" with ConjunctionHundreds.
        ''' </summary>
        Private Function ToWords(ByVal value As Long) As String
            ' Works down by size: below 20 one word, below 100 a tens word plus a hyphenated unit,
            ' below 1000 a hundreds count plus the rest. Anything larger takes the biggest scale
            ' that fits, with both the count and the remainder spelled by recursion.
            Dim small() As String = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten",
                                     "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
            Dim tens() As String = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
            Dim scales() As String = {"trillion", "billion", "million", "thousand"}
            Dim scaleValues() As Long = {1000000000000L, 1000000000L, 1000000L, 1000L}

            If value < 20 Then Return small(CInt(value))
            If value < 100 Then Return tens(CInt(value \ 10)) & If(value Mod 10 = 0, "", "-" & small(CInt(value Mod 10)))
            If value < 1000 Then
                If value Mod 100 = 0 Then Return small(CInt(value \ 100)) & " hundred"
                Return small(CInt(value \ 100)) & " hundred " & If(ConjunctionHundreds, "and ", "") & ToWords(value Mod 100)
            End If
            For i As Integer = 0 To scaleValues.Length - 1
                If value >= scaleValues(i) Then
                    Dim result As String = ToWords(value \ scaleValues(i)) & " " & scales(i)
                    ' The remainder is appended without "and". So 1005 gives "one thousand five",
                    ' 2000000 gives just "two million", and 1234567 gives "one million two hundred
                    ' thirty-four thousand five hundred sixty-seven".
                    If value Mod scaleValues(i) <> 0 Then result &= " " & ToWords(value Mod scaleValues(i))
                    Return result
                End If
            Next
            Return String.Empty
        End Function

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' The invariant culture keeps the decimal point whatever the machine's culture. A
                ' null writer writes nothing and is returned as Nothing.
                writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' The iterator's current node is the valueSet element.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' A missing number attribute leaves Number as it was and the navigator on the element.
            ' Standard and Words are not rebuilt here; they need CalculateSolution once the
            ' activity's settings have been applied.
            If iterator IsNot Nothing AndAlso iterator.Current.MoveToAttribute("number", String.Empty) Then
                Number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToParent()
            End If
        End Sub

        ''' <summary>
        ''' The shallow copy includes the computed Standard and Words, which are strings, so the
        ''' copy stands on its own.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

#End Region

    End Class

End Namespace
