Imports System.Globalization
Imports System.Text
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MyMath
    ''' <summary>
    ''' The number side of Utilities: random values drawn from the program's one generator, value
    ''' ranges, decimal places, culture-aware formatting and parsing, rounding, primes, factors,
    ''' multiples and Roman numerals.
    ''' </summary>
    Public Partial Module Utilities

#Region "Random values"

        ''' <summary>
        ''' One generator serves every caller, so results come from a single sequence: the
        ''' program's own, FormWorkspace.MyRandom.
        ''' </summary>
        Private ReadOnly Property m_myRandom As Random
            Get
                Return FormWorkspace.MyRandom
            End Get
        End Property

        ''' <summary>
        ''' maxValue is exclusive, so (0, list.Count) gives a valid index into list.
        ''' </summary>
        Public Function GetRandomInteger(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
            Return m_myRandom.Next(minValue, maxValue)
        End Function

        ''' <summary>
        ''' An index into the 100-entry arrays of GetDecimalPlaces, GetExponents and
        ''' AcquireDecimalMultipliers: 0 to 99.
        ''' </summary>
        Public Function GetDecimalCounter() As Integer
            Return m_myRandom.Next(100)
        End Function

        ''' <summary>
        ''' 0 to 99.
        ''' </summary>
        Public Function GetRandomCounter100() As Integer
            Return m_myRandom.Next(100)
        End Function

        ''' <summary>
        ''' 0 to 199, an index into the 200-entry arrays of GetRandomIntegerArray.
        ''' </summary>
        Public Function GetRandomCounter200() As Integer
            Return m_myRandom.Next(200)
        End Function

        ''' <summary>
        ''' A value from minValue to maxValue, both included. Normal draws evenly over the whole
        ''' range; Balanced first picks one of the digit ranges of SetRanges, so 1-digit values come
        ''' up as often as 3-digit ones.
        ''' </summary>
        Public Function GetRandomLong(ByVal minValue As Long, ByVal maxValue As Long, ByVal distribution As DistributionEnumeration, ByVal ranges As TCollection(Of DigitRange)) As Long
            If distribution = DistributionEnumeration.Balanced AndAlso ranges IsNot Nothing AndAlso ranges.Count > 0 Then
                Dim range As DigitRange = ranges(m_myRandom.Next(ranges.Count))
                minValue = range.Min
                maxValue = range.Max
            End If
            Return minValue + CLng(Math.Floor(m_myRandom.NextDouble() * (maxValue - minValue + 1)))
        End Function

        ''' <summary>
        ''' GetRandomLong for Integer ranges: minValue to maxValue, both included.
        ''' </summary>
        Public Function GetDistributedRandomInteger(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal distribution As DistributionEnumeration, ByVal ranges As TCollection(Of DigitRange)) As Integer
            Return CInt(GetRandomLong(minValue, maxValue, distribution, ranges))
        End Function

        ''' <summary>
        ''' Splits low to high into ranges of equal digit count, for example 5 to 250 into 5-9,
        ''' 10-99 and 100-250, and -15 to 3 into -15 to -10, -9 to -1 and 0 to 3.
        ''' </summary>
        Public Function SetRanges(ByVal low As Long, ByVal high As Long) As TCollection(Of DigitRange)
            Dim ranges As New TCollection(Of DigitRange)
            Dim current As Long = low
            Do While current <= high
                Dim digits As Integer = Math.Abs(current).ToString(CultureInfo.InvariantCulture).Length
                Dim last As Long
                If current >= 0 Then
                    last = CLng(10 ^ digits) - 1
                Else
                    last = -CLng(10 ^ (digits - 1))
                End If
                last = Math.Min(last, high)
                ranges.Add(New DigitRange(current, last))
                If last = Long.MaxValue Then Exit Do
                current = last + 1
            Loop
            Return ranges
        End Function

        ''' <summary>
        ''' The grid checks low and high one at a time, so low may exceed high; the low value used
        ''' is then high.
        ''' </summary>
        Public Function CheckMinValue(ByVal low As Integer, ByVal high As Integer) As Integer
            Return Math.Min(low, high)
        End Function

        Public Function CheckMinValue(ByVal low As Long, ByVal high As Long) As Long
            Return Math.Min(low, high)
        End Function

        ''' <summary>
        ''' 0 to count - 1, each once, in random order.
        ''' </summary>
        Public Function GetScrambledIntegers(ByVal count As Integer) As TCollection(Of Integer)
            Dim values As New List(Of Integer)
            For i As Integer = 0 To count - 1
                values.Add(i)
            Next
            Shuffle(values)
            Dim scrambled As New TCollection(Of Integer)
            For Each value As Integer In values
                scrambled.Add(value)
            Next
            Return scrambled
        End Function

        ''' <summary>
        ''' length indexes from 0 to count - 1. Every block of count entries holds each index once
        ''' in random order, so an index repeats only after all the others have come up.
        ''' </summary>
        Public Function GetRandomIndexArray(ByVal count As Integer, ByVal length As Integer) As ArrayList
            Dim indexes As New ArrayList
            If count <= 0 Then Return indexes
            Do While indexes.Count < length
                For Each index As Integer In GetScrambledIntegers(count)
                    If indexes.Count = length Then Exit For
                    indexes.Add(index)
                Next
            Loop
            Return indexes
        End Function

        ''' <summary>
        ''' The "|"-separated values (for example the denominators "3|4|5|6|8") spread evenly over
        ''' count entries in random order, so any entry picked at random is each value equally
        ''' often.
        ''' </summary>
        Public Function GetRandomIntegerArray(ByVal values As String, ByVal count As Integer) As Integer()
            Dim choices() As String = values.Split("|"c)
            Dim result(count - 1) As Integer
            Dim order As TCollection(Of Integer) = GetScrambledIntegers(count)
            For i As Integer = 0 To count - 1
                result(order(i)) = Integer.Parse(choices(i Mod choices.Length).Trim(), CultureInfo.InvariantCulture)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The decimal place counts chosen in the grid ("0|2") spread over count entries, indexed
        ''' through GetDecimalCounter.
        ''' </summary>
        Public Function GetDecimalPlaces(ByVal decimals As String, ByVal count As Integer) As Integer()
            Return GetRandomIntegerArray(decimals, count)
        End Function

        ''' <summary>
        ''' The exponents chosen in the grid ("2|3") spread over count entries.
        ''' </summary>
        Public Function GetExponents(ByVal exponents As String, ByVal count As Integer) As Integer()
            Return GetRandomIntegerArray(exponents, count)
        End Function

        ''' <summary>
        ''' For each decimal place count of GetDecimalPlaces the multiplier that puts that many places
        ''' into a whole number: 0 gives 1, 2 gives 0.01.
        ''' </summary>
        Public Function AcquireDecimalMultipliers(ByVal decimals As String, ByVal count As Integer) As Decimal()
            Dim places() As Integer = GetDecimalPlaces(decimals, count)
            Dim multipliers(count - 1) As Decimal
            For i As Integer = 0 To count - 1
                multipliers(i) = New Decimal(1, 0, 0, False, CByte(places(i)))
            Next
            Return multipliers
        End Function

        ''' <summary>
        ''' A whole number whose root-th root is whole and that lies in low to high, for example 49
        ''' for root 2. The root is drawn with the distribution; if no such number lies in the range,
        ''' a plain value of the range is returned.
        ''' </summary>
        Public Function GetNonFractionalRootValue(ByVal low As Integer, ByVal high As Integer, ByVal distribution As DistributionEnumeration, ByVal ranges As TCollection(Of DigitRange), ByVal root As Integer) As Integer
            Dim lowBase As Integer = CInt(Math.Ceiling(Math.Pow(Math.Max(low, 0), 1 / root) - 0.000001))
            Dim highBase As Integer = CInt(Math.Floor(Math.Pow(Math.Max(high, 0), 1 / root) + 0.000001))
            If CLng(lowBase) ^ root < low Then lowBase += 1
            If CLng(highBase) ^ root > high Then highBase -= 1
            If high < 0 OrElse lowBase > highBase Then
                Return GetDistributedRandomInteger(low, high, distribution, ranges)
            End If
            Dim baseValue As Integer = GetDistributedRandomInteger(lowBase, highBase, distribution, SetRanges(lowBase, highBase))
            Return CInt(CLng(baseValue) ^ root)
        End Function

        ''' <summary>
        ''' Keeps a random number of leading digits (at least one) and rounds the rest away, for
        ''' example 45678 to 46000 or 45700.
        ''' </summary>
        Public Function RoundToRandomValue(ByVal value As Long) As Long
            Dim digits As Integer = Math.Abs(value).ToString(CultureInfo.InvariantCulture).Length
            Dim keep As Integer = m_myRandom.Next(1, digits + 1)
            Return CLng(RoundMidPointAwayFromZero(value, keep - digits))
        End Function

        Private Sub Shuffle(ByVal values As List(Of Integer))
            For i As Integer = values.Count - 1 To 1 Step -1
                Dim j As Integer = m_myRandom.Next(i + 1)
                Dim swap As Integer = values(i)
                values(i) = values(j)
                values(j) = swap
            Next
        End Sub

#End Region

#Region "Decimal places"

        ''' <summary>
        ''' The places the Decimal carries, trailing zeros included: 3.50 gives 2, 35.0 gives 1.
        ''' </summary>
        Public Function GetNumberOfDecimalPlaces(ByVal value As Decimal) As Integer
            Return (Decimal.GetBits(value)(3) >> 16) And &HFF
        End Function

        ''' <summary>
        ''' The digits without the decimal point: 3.25 gives 325 and 35.0 gives 350.
        ''' </summary>
        Public Function RemoveDecimals(ByVal value As Decimal) As Long
            Return CLng(value * CDec(10 ^ GetNumberOfDecimalPlaces(value)))
        End Function

        ''' <summary>
        ''' 2500.0 gives 2500 and 3.1400 gives 3.14.
        ''' </summary>
        Public Function RemoveTrailingZerosInDecimal(ByVal value As Decimal) As Decimal
            Return value / 1.0000000000000000000000000000D
        End Function

        ''' <summary>
        ''' "3.500" gives "3.5" and "2.00" gives "2", with the current culture's decimal separator.
        ''' Text without that separator is returned as it is.
        ''' </summary>
        Public Function RemoveTrailingDecimalZerosInString(ByVal value As String) As String
            Dim separator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If Not value.Contains(separator) Then Return value
            Return value.TrimEnd("0"c).TrimEnd(separator.ToCharArray())
        End Function

        ''' <summary>
        ''' For the coefficient of scientific notation, which is written with "." : "4.500" gives
        ''' "4.5" and "3.000" gives "3".
        ''' </summary>
        Public Function StripTrailingDecimalZeros(ByVal value As String) As String
            If Not value.Contains(".") Then Return value
            Return value.TrimEnd("0"c).TrimEnd("."c)
        End Function

        ''' <summary>
        ''' The whole number with decimalCount places, without its leading zero: 5 with 2 places
        ''' gives ".05" (in the current culture), 125 with 2 gives "1.25".
        ''' </summary>
        Public Function GetDecimalValue(ByVal value As Integer, ByVal decimalCount As Integer) As String
            Return FormatNumber(value * New Decimal(1, 0, 0, False, CByte(decimalCount)), decimalCount, False)
        End Function

#End Region

#Region "Culture formatting and parsing"

        ''' <summary>
        ''' Two decimal places with grouping, without a currency symbol (the caller adds the one the
        ''' user chose).
        ''' </summary>
        Public Function NumberToCurrencyFormat(ByVal value As Decimal) As String
            Return value.ToString("N2", CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' The amount in the current culture's own currency form, symbol included.
        ''' </summary>
        Public Function NumberToSystemCurrencyFormat(ByVal value As Decimal) As String
            Return value.ToString("C2", CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' The value with decimalPlaces places and digit grouping in the current culture. Without
        ''' includeLeadingZero a zero before the decimal separator is left out: 0.37 gives ".37".
        ''' </summary>
        Public Function FormatNumber(ByVal value As Decimal, ByVal decimalPlaces As Integer, ByVal includeLeadingZero As Boolean) As String
            Dim text As String = value.ToString("N" & decimalPlaces.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
            Dim zeroPoint As String = "0" & CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If Not includeLeadingZero Then
                Dim sign As String = CultureInfo.CurrentCulture.NumberFormat.NegativeSign
                If text.StartsWith(zeroPoint, StringComparison.Ordinal) Then
                    text = text.Substring(1)
                ElseIf text.StartsWith(sign & zeroPoint, StringComparison.Ordinal) Then
                    text = sign & text.Substring(sign.Length + 1)
                End If
            End If
            Return text
        End Function

        Public Function GetCurrentDecimalSeparator() As Char
            Return CChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        End Function

        Public Function GetCurrentCurrencyGroupSeparator() As Char
            Return CChar(CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator)
        End Function

        ''' <summary>
        ''' True for the current culture's decimal separator, as typed in an editor box.
        ''' </summary>
        Public Function IsDecimalSeparator(ByVal character As Char) As Boolean
            Return character = GetCurrentDecimalSeparator()
        End Function

        ''' <summary>
        ''' Accepts digits with a decimal point only; signs, group separators and spaces fail. Anything
        ''' unparsable returns 1, so "-2.5" gives 1. value must not be Nothing, since the fallback calls
        ''' Contains on it.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function DecimalStringToInvariantDecimal(ByVal value As String) As Decimal
            Dim result As Decimal
            If Not Decimal.TryParse(value, Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, result) Then
                ' The second try treats a single comma as the decimal point, so "2,5" gives 2.5.
                Dim invariantValue As String = EnsureInvariantDecimalString(value)
                If Not Decimal.TryParse(invariantValue, Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, result) Then result = Decimal.One
            End If
            Return result
        End Function

        Public Function EnsureInvariantDecimalString(ByVal value As String) As String
            ' Only a string with exactly one comma is changed: "1,5" becomes "1.5", while "1,000,5" is
            ' returned as is.
            If value.Contains(",") Then
                If Not (value.LastIndexOf(",", StringComparison.OrdinalIgnoreCase) > value.IndexOf(",", StringComparison.OrdinalIgnoreCase)) Then
                    value = value.Replace(",", ".")
                End If
            End If
            Return value
        End Function

        ''' <summary>
        ''' Saved files hold numbers in the invariant culture, so they read back the same under
        ''' every locale. Also called as text.IntegerStringToInvariantInteger().
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function IntegerStringToInvariantInteger(ByVal value As String) As Integer
            Return Integer.Parse(value, CultureInfo.InvariantCulture)
        End Function

#End Region

#Region "Rounding"

        ''' <summary>
        ''' Rounds to decimals places, halves away from zero; negative decimals round to tens,
        ''' hundreds...: (2.5, 0) gives 3 and (1250, -2) gives 1300.
        ''' </summary>
        Public Function RoundMidPointAwayFromZero(ByVal value As Decimal, ByVal decimals As Integer) As Decimal
            Return RoundTo(value, decimals, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>
        ''' As RoundMidPointAwayFromZero with halves to the even neighbour: (2.5, 0) gives 2 and
        ''' (1250, -2) gives 1200.
        ''' </summary>
        Public Function RoundMidPointToEven(ByVal value As Decimal, ByVal decimals As Integer) As Decimal
            Return RoundTo(value, decimals, MidpointRounding.ToEven)
        End Function

        Private Function RoundTo(ByVal value As Decimal, ByVal decimals As Integer, ByVal mode As MidpointRounding) As Decimal
            If decimals >= 0 Then Return Math.Round(value, decimals, mode)
            Dim factor As Decimal = CDec(10 ^ -decimals)
            Return Math.Round(value / factor, 0, mode) * factor
        End Function

        ''' <summary>
        ''' Rounds down to the highest place: 289 gives 200 and 5 gives 5.
        ''' </summary>
        Public Function RoundToHighestValue(ByVal value As Long) As Long
            Dim factor As Long = CLng(10 ^ (Math.Abs(value).ToString(CultureInfo.InvariantCulture).Length - 1))
            Return (value \ factor) * factor
        End Function

        ''' <summary>
        ''' The next whole number up: 2.5 gives 3, 2 stays 2.
        ''' </summary>
        Public Function RoundToNextWholeNumber(ByVal value As Decimal) As Decimal
            Return Decimal.Ceiling(value)
        End Function

#End Region

#Region "Whole numbers"

        Public Function IsEven(ByVal value As Decimal) As Boolean
            Return value Mod 2 = 0
        End Function

        ''' <summary>
        ''' True when the value has a part after the decimal point: 2.5 but not 2.0.
        ''' </summary>
        Public Function IsFractional(ByVal value As Decimal) As Boolean
            Return value <> Decimal.Truncate(value)
        End Function

        Public Function IsNegative(ByVal value As Decimal) As Boolean
            Return value < 0
        End Function

        Public Function ChangePositiveToNegative(ByVal value As Integer) As Integer
            Return -Math.Abs(value)
        End Function

        Public Function ChangeNegativeToPositive(ByVal value As Integer) As Integer
            Return Math.Abs(value)
        End Function

        ''' <summary>
        ''' True when dividend / divisor is not whole.
        ''' </summary>
        Public Function HasRemainder(ByVal dividend As Long, ByVal divisor As Long) As Boolean
            Return dividend Mod divisor <> 0
        End Function

        ''' <summary>
        ''' A prime has exactly two factors, 1 and itself; 0 and 1 are not prime.
        ''' </summary>
        Public Function IsNumberPrime(ByVal value As Long) As Boolean
            If value < 2 Then Return False
            Dim divisor As Long = 2
            Do While divisor * divisor <= value
                If value Mod divisor = 0 Then Return False
                divisor += 1
            Loop
            Return True
        End Function

        ''' <summary>
        ''' The prime factors from smallest to largest, each as often as it divides: 12 gives 2, 2,
        ''' 3 and a prime gives itself. Values below 2 give themselves.
        ''' </summary>
        Public Function PrimeFactors(ByVal value As Long) As Long()
            Dim factors As New List(Of Long)
            Dim rest As Long = value
            Dim divisor As Long = 2
            Do While divisor * divisor <= rest
                Do While rest Mod divisor = 0
                    factors.Add(divisor)
                    rest \= divisor
                Loop
                divisor += 1
            Loop
            If rest > 1 OrElse factors.Count = 0 Then factors.Add(rest)
            Return factors.ToArray()
        End Function

        ''' <summary>
        ''' The factors from smallest to largest, joined by the culture's list separator: 12 gives
        ''' "1, 2, 3, 4, 6, 12", or "2, 3, 4, 6" without 1 and the number itself.
        ''' </summary>
        Public Function GetFactors(ByVal value As Integer, ByVal includeOneAndNumber As Boolean) As String
            Dim factors As New List(Of String)
            For factor As Integer = 1 To value
                If value Mod factor = 0 AndAlso (includeOneAndNumber OrElse (factor <> 1 AndAlso factor <> value)) Then
                    factors.Add(factor.ToString("n0", CultureInfo.CurrentCulture))
                End If
            Next
            Return String.Join(CultureInfo.CurrentCulture.TextInfo.ListSeparator & " ", factors.ToArray())
        End Function

        ''' <summary>
        ''' The first count multiples, starting with the number itself: (3, 4) gives "3, 6, 9, 12".
        ''' </summary>
        Public Function GetMultiples(ByVal value As Integer, ByVal count As Integer) As String
            Dim multiples As New List(Of String)
            For i As Integer = 1 To count
                multiples.Add((CLng(value) * i).ToString("n0", CultureInfo.CurrentCulture))
            Next
            Return String.Join(CultureInfo.CurrentCulture.TextInfo.ListSeparator & " ", multiples.ToArray())
        End Function

        ''' <summary>
        ''' Roman numerals for 1 to 3999: 1994 gives "MCMXCIV".
        ''' </summary>
        Public Function ConvertToRoman(ByVal value As Integer) As String
            Dim values() As Integer = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
            Dim numerals() As String = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
            Dim roman As New StringBuilder
            For i As Integer = 0 To values.Length - 1
                Do While value >= values(i)
                    roman.Append(numerals(i))
                    value -= values(i)
                Loop
            Next
            Return roman.ToString()
        End Function

        ''' <summary>
        ''' 1 gives "A", 26 gives "Z", 27 gives "AA".
        ''' </summary>
        Public Function GetLetterForNumber(ByVal value As Integer) As String
            Dim letters As String = String.Empty
            Do While value > 0
                value -= 1
                letters = ChrW(AscW("A"c) + value Mod 26) & letters
                value \= 26
            Loop
            Return letters
        End Function

        ''' <summary>
        ''' The values from smallest to largest, or largest to smallest when ascending is False;
        ''' the list passed in keeps its order.
        ''' </summary>
        Public Function GetOrderedNumbers(ByVal values As TCollection(Of Decimal), ByVal ascending As Boolean) As TCollection(Of Decimal)
            Dim sorted As New List(Of Decimal)(values)
            sorted.Sort()
            If Not ascending Then sorted.Reverse()
            Dim ordered As New TCollection(Of Decimal)
            For Each value As Decimal In sorted
                ordered.Add(value)
            Next
            Return ordered
        End Function

#End Region

#Region "Symbols and geometry"

        ''' <summary>
        ''' 0 gives the times sign, 1 (UseDotForMultiplication) the raised dot.
        ''' </summary>
        Public Function GetMultiplicationFormat(ByVal multiplicationFormat As Integer) As String
            If multiplicationFormat = 1 Then Return ChrW(&HB7)
            Return My.Resources.SymbolMultiplication
        End Function

        ''' <summary>
        ''' The angle in degrees (0 to 180) at the first point between the lines to the second and
        ''' third points, from their vectors; mirror-image triples give the same angle.
        ''' </summary>
        Public Function GetAngleBetweenLinesVect(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single) As Single
            Dim firstX As Double = x2 - x1, firstY As Double = y2 - y1
            Dim secondX As Double = x3 - x1, secondY As Double = y3 - y1
            Dim cosine As Double = (firstX * secondX + firstY * secondY) / (Math.Sqrt(firstX * firstX + firstY * firstY) * Math.Sqrt(secondX * secondX + secondY * secondY))
            Return CSng(Math.Acos(Math.Max(-1, Math.Min(1, cosine))) * 180 / Math.PI)
        End Function

#End Region

    End Module
End Namespace
