Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One number of an Expanded Notation exercise and its two forms for the current Task: the
''' standard form (NumberSolution) and the words, expanded, full expanded or place value form
''' (ExpandedSolution). Tasks ending in "to Standard" make the standard form the answer.
''' </summary>
Public Class ExpandedNotationValueSet
    Implements ICloneable

#Region " Fields and Properties "
    Private _number As Decimal
    Public Property Number As Decimal
        Get
            Return _number
        End Get
        Set(value As Decimal)
            _number = value
        End Set
    End Property

    ''' <summary>
    ''' Matched exactly and case-sensitively against the task names in CalculateSolution; a name
    ''' none of its cases lists yields no terms, so ExpandedSolution becomes "0".
    ''' </summary>
    Private _task As String = "Standard to Words"
    Public Property Task As String
        Get
            Return _task
        End Get
        Set(value As String)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Empty until CalculateSolution runs, and not recomputed when Number or Task is later set, so
    ''' callers must call it again after changing either.
    ''' </summary>
    Private _numberSolution As String = String.Empty
    Public ReadOnly Property NumberSolution As String
        Get
            Return _numberSolution
        End Get
    End Property

    Private _expandedSolution As String = String.Empty
    Public ReadOnly Property ExpandedSolution As String
        Get
            Return _expandedSolution
        End Get
    End Property

    Public ReadOnly Property SolutionIsNumber As Boolean
        Get
            ' Ordinal, so the suffix must match in case as well: "Words to Standard" qualifies,
            ' "words to standard" does not.
            Return Task IsNot Nothing AndAlso Task.EndsWith("to Standard", StringComparison.Ordinal)
        End Get
    End Property

    ''' <summary>
    ''' The answer of the exercise, as the answer bank shows it.
    ''' </summary>
    Public ReadOnly Property Solution As String
        Get
            If SolutionIsNumber Then Return NumberSolution
            Return ExpandedSolution
        End Get
    End Property
#End Region

#Region " Solution "
    Private Shared ReadOnly _ones() As String = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten",
        "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
    Private Shared ReadOnly _tens() As String = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
    Private Shared ReadOnly _groups() As String = {"", " thousand", " million", " billion", " trillion"}
    Private Shared ReadOnly _placesWhole() As String = {"one", "ten", "hundred", "thousand", "ten thousand", "hundred thousand",
        "million", "ten million", "hundred million", "billion", "ten billion", "hundred billion", "trillion"}
    Private Shared ReadOnly _placesDecimal() As String = {"tenth", "hundredth", "thousandth", "ten-thousandth", "hundred-thousandth", "millionth"}

    Public Sub CalculateSolution()
        Dim value As Decimal = Math.Abs(Number)
        ' Digits without trailing zeros after the decimal point: 34.50 gives "34" and "5".
        Dim parts() As String = value.ToString("0.############################", CultureInfo.InvariantCulture).Split("."c)
        Dim whole As String = parts(0)
        Dim fraction As String = If(parts.Length > 1, parts(1), String.Empty)

        ' Formats Number itself rather than its absolute value, so a minus sign appears only here;
        ' the count of decimals equals the significant fraction digits, e.g. 1234.50 gives
        ' "#,##0.0" and "1,234.5" under a culture using commas and points.
        _numberSolution = Number.ToString("#,##0" & If(fraction.Length > 0, "." & New String("0"c, fraction.Length), String.Empty), CultureInfo.CurrentCulture)

        Dim terms As New List(Of String)
        ' Whole and fraction digits form one string, so the position alone gives the power: for
        ' 34.5 the digits "345" with a whole length of 2 give powers 1, 0 and -1.
        Dim digits As String = whole & fraction
        For i As Integer = 0 To digits.Length - 1
            Dim digit As Integer = AscW(digits(i)) - AscW("0"c)
            ' Zero digits add no term, so 305 becomes "300 + 5" rather than "300 + 0 + 5".
            If digit = 0 Then Continue For
            ' Power of ten of this digit: 2 for the hundreds of "345", -1 for tenths.
            Dim power As Integer = whole.Length - 1 - i
            Dim placeValue As Decimal = PowerOfTen(power)
            Select Case Task
                Case "Standard to Expanded", "Expanded to Standard"
                    terms.Add(FormatValue(digit * placeValue))
                Case "Standard to Full Expanded", "Full Expanded to Standard"
                    terms.Add("(" & CStr(digit) & " " & My.Resources.SymbolMultiplication & " " & FormatValue(placeValue) & ")")
                Case "Standard to Place Value", "Place Value to Standard"
                    ' Indexes are capped at each table's last entry, so a digit beyond the
                    ' trillions is still called "trillion" and one beyond millionths "millionth";
                    ' digit 4 at power -2 gives "4 hundredths".
                    Dim place As String = If(power >= 0, _placesWhole(Math.Min(power, _placesWhole.Length - 1)), _placesDecimal(Math.Min(-power - 1, _placesDecimal.Length - 1)))
                    terms.Add(CStr(digit) & " " & place & If(digit = 1, String.Empty, "s"))
            End Select
        Next

        Select Case Task
            Case "Standard to Words", "Words to Standard"
                _expandedSolution = NumberInWords(whole, fraction)
            Case Else
                ' A Number of zero has no nonzero digit and would otherwise join to an empty
                ' string.
                If terms.Count = 0 Then terms.Add("0")
                _expandedSolution = String.Join(" " & My.Resources.SymbolAddition & " ", terms)
        End Select
    End Sub

    Private Shared Function PowerOfTen(power As Integer) As Decimal
        Dim result As Decimal = 1D
        ' Built by repeated Decimal multiplication or division, so 10 to the power -1 is exactly
        ' 0.1.
        For i As Integer = 1 To Math.Abs(power)
            result = If(power > 0, result * 10D, result / 10D)
        Next
        Return result
    End Function

    Private Shared Function FormatValue(value As Decimal) As String
        ' Drops trailing zeros and adds group separators of the current culture, e.g. 3000 gives
        ' "3,000" and 0.40 gives "0.4".
        Return value.ToString("#,##0.############################", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' 1234.05 gives "one thousand two hundred thirty-four and five hundredths".
    ''' </summary>
    Private Shared Function NumberInWords(whole As String, fraction As String) As String
        Dim words As String = WholeInWords(Decimal.Parse(whole, CultureInfo.InvariantCulture))
        If fraction.Length = 0 Then Return words
        Dim fractionValue As Decimal = Decimal.Parse(fraction, CultureInfo.InvariantCulture)
        ' The fraction digits are read as one integer over the place of the last digit: "05" is 5
        ' over hundredths, giving "five hundredths"; only a value of exactly 1 stays singular.
        Dim fractionWords As String = WholeInWords(fractionValue) & " " & _placesDecimal(Math.Min(fraction.Length - 1, _placesDecimal.Length - 1)) & If(fractionValue = 1D, String.Empty, "s")
        ' A number below one drops the "zero and" part: 0.5 gives "five tenths".
        If whole = "0" Then Return fractionWords
        Return words & " and " & fractionWords
    End Function

    Private Shared Function WholeInWords(value As Decimal) As String
        ' Zero must be handled here because the loop below would not run and would return an empty
        ' string.
        If value = 0D Then Return _ones(0)
        Dim groups As New List(Of String)
        Dim groupIndex As Integer = 0
        Do While value > 0D
            ' Each pass takes the lowest three digits, and groupIndex picks their scale word; zero
            ' groups are skipped, so 1000005 gives "one million five".
            Dim group As Integer = CInt(value Mod 1000D)
            If group > 0 Then groups.Insert(0, HundredsInWords(group) & _groups(groupIndex))
            value = Decimal.Truncate(value / 1000D)
            groupIndex += 1
        Loop
        Return String.Join(" ", groups)
    End Function

    Private Shared Function HundredsInWords(value As Integer) As String
        Dim words As New List(Of String)
        ' Takes a value of 0 to 999; 342 gives "three hundred", then 42 gives "forty-two".
        If value >= 100 Then words.Add(_ones(value \ 100) & " hundred")
        value = value Mod 100
        If value >= 20 Then
            words.Add(_tens(value \ 10) & If(value Mod 10 > 0, "-" & _ones(value Mod 10), String.Empty))
        ElseIf value > 0 Then
            words.Add(_ones(value))
        End If
        Return String.Join(" ", words)
    End Function
#End Region

#Region " XML and Clone "
    ''' <summary>
    ''' Only the number is written; the solutions follow from it and the set's Task after reading.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture, so the file reads back the same under any regional setting.
            writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator's current node is the valueSet element (its children are not moved to).
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Dim temp As String = iterator.Current.GetAttribute("number", String.Empty)
        ' A missing or empty attribute leaves Number as it was; the solutions are not recomputed
        ' here, so CalculateSolution must follow once Task is set.
        If temp <> String.Empty Then Number = Decimal.Parse(temp, CultureInfo.InvariantCulture)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' All fields are a Decimal and strings, so the copy carries Number, Task and both
        ' solutions without recalculating them.
        Return MemberwiseClone()
    End Function
#End Region

End Class
