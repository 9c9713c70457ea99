' Represents a fraction as a whole part plus numerator over denominator, with arithmetic,
' comparison, conversion, text and XML support. Values come in from three integers, from a
' Decimal, or from an XFractionLabel whose "#" cells leave fields at zero. Normalize,
' ToLowestTerms, ToImproperFraction and ToMixedNumber rewrite the fields in place, while the
' arithmetic operators build new instances by folding whole parts into numerators and dividing by
' the private GCD overloads where needed. Most arithmetic results are not reduced, so callers run
' Normalize or ToLowestTerms when they need simplest form. The relational operators compare by
' value on normalized copies, while = and <> compare the three stored fields. FractionGroup holds
' a collection of these fractions and clones that collection along with the group.
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Globalization
Imports System.Xml.XPath


Namespace Fractions

    ''' <summary>
    ''' A value is CardinalNumber plus Numerator/Denominator. A zero numerator, or a zero
    ''' denominator in ToDecimal, leaves only the whole part. When the whole part is negative, the
    ''' fraction part is subtracted from it, as in ToDecimal and MixedNumberToImproperFraction, so
    ''' -2 with 1/4 means -2.25. With a zero whole part, the sign sits on the numerator.
    ''' </summary>
    Public Class Fraction
        Implements ICloneable

#Const TRACE = CONFIG_Debug
        Const ModuleName As String = "Fraction"


#Region "Properties"

        Private _numerator As Integer                           'Numerator of fraction
        ''' <summary>
        ''' Normalize and ToLowestTerms set this to 0 when the numerator is zero. ToDecimal,
        ''' ToString and the arithmetic read 0 as having no fraction part, and multiplication and
        ''' division use 1 in its place.
        ''' </summary>
        Private _denominator As Integer                         'Denominator must be > 0.
        Private _cardinalNumber As Integer                      'Whole number part of mixed number. Should be 0 for improper or standalone fractions.
        Private _allowCardinalNumberZero As Boolean             'When true, forces the display of a zero cardinal number (whole number)
        ''' <summary>
        ''' Within this class the two hidden flags are only stored, copied by Clone and written by
        ''' WriteXml; ReadXml does not restore them.
        ''' </summary>
        Private _hiddenNumerator As Boolean
        Private _hiddenDenominator As Boolean

        Public Property Numerator() As Integer
            Get
                Return Me._numerator
            End Get
            Set(ByVal value As Integer)
                Me._numerator = value
            End Set
        End Property

        Public Property Denominator() As Integer
            Get
                Return Me._denominator
            End Get
            Set(ByVal value As Integer)
                Me._denominator = value
            End Set
        End Property

        Public Property CardinalNumber() As Integer
            Get
                Return Me._cardinalNumber
            End Get
            Set(ByVal value As Integer)
                Me._cardinalNumber = value
            End Set
        End Property

        Public Property AllowCardinalNumberZero() As Boolean
            Get
                Return Me._allowCardinalNumberZero
            End Get
            Set(ByVal value As Boolean)
                Me._allowCardinalNumberZero = value
            End Set
        End Property

        Public Property HiddenNumerator() As Boolean
            Get
                Return Me._hiddenNumerator
            End Get
            Set(ByVal value As Boolean)
                Me._hiddenNumerator = value
            End Set
        End Property

        Public Property HiddenDenominator() As Boolean
            Get
                Return Me._hiddenDenominator
            End Get
            Set(ByVal value As Boolean)
                Me._hiddenDenominator = value
            End Set
        End Property

#End Region 'Properties

#Region "Constructors"

        Public Sub New()

        End Sub

        Public Sub New(ByVal numerator As Integer, ByVal denominator As Integer, ByVal cardinalNumber As Integer)
            Me._numerator = numerator
            Me._denominator = denominator
            Me._cardinalNumber = cardinalNumber

        End Sub

        ''' <summary>
        ''' Splits a Decimal into a whole part and a fraction over a power of ten built from the
        ''' fraction's decimal digits, left unreduced. When the fraction part rounds to zero or
        ''' below, numerator and denominator both stay 0 and the result is a plain whole number.
        ''' </summary>
        Public Sub New(ByVal value As Decimal, Optional ByVal isThirds As Boolean = False)
            Dim isNegative As Boolean = Utilities.IsNegative(value)
            If isNegative Then value = Math.Abs(value)
            ' The floor is taken of the value rounded to three places. So 2.9996 gives a whole
            ' part of 3 and a fraction of -0.0004, which fails the > 0 test and yields the whole
            ' number 3.
            Dim roundedValue As Decimal = Math.Round(value, 3)
            Dim cardinalNumber As Integer = CType(Math.Floor(roundedValue), Integer)
            Dim fractionalDecimal As Decimal = Decimal.Round(value - cardinalNumber, 5)

            Dim numerator, denominator As Integer
            If fractionalDecimal > 0 Then
                Dim decimalPlaces As Integer = Utilities.GetNumberOfDecimalPlaces(fractionalDecimal)
                ' The denominator is 10 raised to the count from GetNumberOfDecimalPlaces, and the
                ' numerator is the fraction scaled by it. A fraction read as 75 over 100 stays
                ' 75/100 here.
                denominator = CType(Math.Pow(10, decimalPlaces), Integer)
                numerator = CType(fractionalDecimal * denominator, Integer)

                ' With isThirds the denominator is forced to 3, and only the numerators 333 and
                ' 667 are mapped, to 1 and 2. So a fraction read as 333/1000 becomes 1/3, while
                ' any other numerator is kept as it is over 3.
                If isThirds Then
                    denominator = 3
                    Select Case numerator
                        Case 333
                            numerator = 1
                        Case 667
                            numerator = 2
                    End Select
                End If

            End If
            ' The sign goes on the whole part when there is one, otherwise on the numerator. So
            ' -2.5 keeps a positive fraction under a whole part of -2, and -0.5 puts the minus on
            ' the numerator.
            If isNegative Then
                If cardinalNumber = 0 Then
                    numerator = 0 - numerator
                Else
                    cardinalNumber = 0 - cardinalNumber
                End If
            End If
            Me._cardinalNumber = cardinalNumber
            Me._numerator = numerator
            Me._denominator = denominator

        End Sub

        ''' <summary>
        ''' Reads the three label texts. A "#" text leaves that field at 0, and any other text must
        ''' convert to Integer, since CType on a non-numeric string throws.
        ''' </summary>
        Public Sub New(ByVal value As XFractionLabel)
            If value.CardinalNumber.Text <> "#" Then Me._cardinalNumber = CType(value.CardinalNumber.Text, Integer)
            If value.Numerator.Text <> "#" Then Me._numerator = CType(value.Numerator.Text, Integer)
            If value.Denominator.Text <> "#" Then Me._denominator = CType(value.Denominator.Text, Integer)
        End Sub

#End Region 'Constructors

#Region "Methods"

        ''' <summary>
        ''' Puts the fields into canonical form. A zero numerator becomes denominator 0 with the
        ''' whole part kept, a negative denominator moves its sign to the numerator, and both are
        ''' divided by their GCD. With asMixedNumber, whole units move into CardinalNumber: 1 with
        ''' 14/4 reduces to 7/2, then gains 3 to give 4 1/2. The relational operators call this on
        ''' copies before comparing.
        ''' </summary>
        Public Sub Normalize(ByVal asMixedNumber As Boolean)
            Dim numerator As Integer = Me._numerator
            Dim denominator As Integer = Me._denominator
            Dim cardinalNumber As Integer = Me._cardinalNumber

            If numerator = 0 Then
                Me._numerator = 0
                Me._denominator = 0
                Me._cardinalNumber = cardinalNumber
                'stands for non-fraction or standalone integer
                Exit Sub
            End If

            If denominator < 0 Then
                numerator = 0 - numerator
                denominator = 0 - denominator
            End If

            Dim commonDivisor As Integer = GCD(numerator, denominator)

            numerator = numerator \ commonDivisor
            denominator = denominator \ commonDivisor

            ' Only a numerator at least as large as the denominator is folded, so a negative
            ' improper numerator such as -7/2 is reduced but stays improper.
            If asMixedNumber AndAlso Not numerator < denominator Then
                cardinalNumber += numerator \ denominator
                numerator = numerator Mod denominator

            End If
            Me._numerator = numerator
            Me._denominator = denominator
            Me._cardinalNumber = cardinalNumber
        End Sub

        ''' <summary>
        ''' Simplifies the Fraction
        ''' </summary>
        Public Sub ToLowestTerms()
            ' Divides numerator and denominator by their GCD without moving whole units, so 1 with
            ' 6/-8 becomes 1 with -3/4. The whole part's sign is set aside and restored unchanged.
            ' A zero numerator clears the denominator to 0.
            Dim numerator As Integer = Me._numerator
            Dim denominator As Integer = Me._denominator
            Dim wholeNumber As Integer = Me._cardinalNumber

            Dim wholeNumberIsNegative As Boolean = MyMath.Utilities.IsNegative(wholeNumber)
            If wholeNumberIsNegative Then wholeNumber = Math.Abs(wholeNumber)

            If numerator = 0 Then
                Me._numerator = 0
                Me._denominator = 0
                If wholeNumberIsNegative Then wholeNumber = 0 - wholeNumber
                Me._cardinalNumber = wholeNumber
                'stands for non-fraction
                Exit Sub
            End If


            If MyMath.Utilities.IsNegative(denominator) Then
                numerator = 0 - numerator
                denominator = 0 - denominator
            End If

            Dim commonDivisor As Integer = GCD(numerator, denominator)

            numerator = numerator \ commonDivisor
            denominator = denominator \ commonDivisor


            If wholeNumberIsNegative Then wholeNumber = 0 - wholeNumber

            Me._numerator = numerator
            Me._denominator = denominator
            Me._cardinalNumber = wholeNumber
        End Sub

        ''' <summary>
        ''' Folds the whole part into the numerator only when the whole part, numerator and
        ''' denominator are all nonzero; the If tests rely on nonzero Integers converting to True.
        ''' Example: -2 with 1/3 takes the magnitude 2 and gives 2*3+1 = 7. The whole part is then
        ''' cleared and the sign moves to the numerator, for -7/3. When nothing is folded, the whole
        ''' part keeps its sign.
        ''' </summary>
        Public Sub ToImproperFraction()
            Dim numerator As Integer = Me._numerator
            Dim denominator As Integer = Me._denominator
            Dim cardinalNumber As Integer = Me._cardinalNumber

            Dim cardinalIsNegative As Boolean = MyMath.Utilities.IsNegative(cardinalNumber)
            If cardinalIsNegative Then cardinalNumber = Math.Abs(cardinalNumber)
            If cardinalNumber Then
                If numerator AndAlso denominator Then
                    numerator = cardinalNumber * denominator + numerator
                    cardinalNumber = 0
                End If
            End If

            If cardinalIsNegative Then
                If cardinalNumber = 0 Then
                    If numerator AndAlso denominator Then numerator = 0 - numerator
                Else
                    cardinalNumber = 0 - cardinalNumber
                End If
            End If

            Me._numerator = numerator
            Me._denominator = denominator
            Me._cardinalNumber = cardinalNumber
        End Sub

        ''' <summary>
        ''' Moves whole units out of an improper numerator into CardinalNumber, working on the
        ''' numerator's magnitude. Example: -7/2 gives a quotient of 3 and a remainder of 1, then
        ''' the whole part is negated, giving -3 1/2 with a positive numerator. A proper negative
        ''' numerator keeps its sign, and a zero numerator changes nothing.
        ''' </summary>
        Public Sub ToMixedNumber()
            Dim numerator As Integer = Me._numerator
            Dim denominator As Integer = Me._denominator
            Dim cardinalNumber As Integer = Me._cardinalNumber

            Dim numeratorIsNegative As Boolean = MyMath.Utilities.IsNegative(numerator)
            If numeratorIsNegative Then numerator = Math.Abs(numerator)
            If Not numerator < denominator Then
                If numerator Then
                    cardinalNumber += numerator \ denominator

                    numerator = numerator Mod denominator

                    ' The negation covers the whole sum, including any whole part held before the
                    ' call, so 1 with -7/2 ends as -4 1/2.
                    If numeratorIsNegative Then cardinalNumber = 0 - cardinalNumber
                End If
            ElseIf numeratorIsNegative Then
                numerator = 0 - numerator
            End If

            Me._numerator = numerator
            Me._denominator = denominator
            Me._cardinalNumber = cardinalNumber
        End Sub

        ''' <summary>
        ''' Only the numerator is zeroed and the denominator stays. ToString, the addition shortcuts
        ''' and Normalize all treat a zero numerator as a plain whole number.
        ''' </summary>
        Public Sub ToStandAloneWholeNumber()
            Me._numerator = 0
        End Sub

        ''' <summary>
        ''' Runs five passes. Each pass scans i from the numerator's value at the start of that pass
        ''' down to 2, and lowers the numerator by one whenever the current numerator and the
        ''' denominator are both divisible by i. Example: 4/6 becomes 3/6 in the first pass (at i =
        ''' 2), then 1/6 in the second (at i = 3, then 2). A drop needs a numerator divisible by
        ''' some i &gt;= 2, so it never goes below 1, and numerators of 1 or less are left alone.
        ''' </summary>
        Public Sub NormalizeNumerator()

            If Me._numerator > 1 Then
                Dim k As Integer

                For k = 0 To 4
                    Dim i As Integer
                    Dim num1 As Integer = Me._numerator
                    For i = num1 To 2 Step -1

                        If Me._numerator Mod i = 0 Then
                            If Me._denominator Mod i = 0 Then
                                Me._numerator -= 1
                            End If
                        End If
                    Next i

                Next k
            End If
        End Sub

        ''' <summary>
        ''' Works on magnitudes: the larger value is kept in den1 and replaced by den1 Mod den2
        ''' until it reaches 0, leaving the GCD in den2. Example: 12 and 18 swap to 18 and 12, and
        ''' 18 Mod 12 = 6. They swap again to 12 and 6, and 12 Mod 6 = 0, so the result is 6. If
        ''' either input is 0, including both, it returns 1, so callers can always divide by the
        ''' result.
        ''' </summary>
        Private Overloads Shared Function GCD(ByVal den1 As Integer, ByVal den2 As Integer) As Integer
            ' Use Euclid's algorithm to find the GCD
            Dim swap As Integer

            den1 = Math.Abs(den1)
            den2 = Math.Abs(den2)


            Do
                If den1 < den2 Then
                    ' Swap.
                    swap = den1
                    den1 = den2
                    den2 = swap
                End If

                If den2 = 0 Then Return 1

                den1 = den1 Mod den2
            Loop While den1 <> 0
            ' Return the result.
            Return den2
        End Function

        ''' <summary>
        ''' The same steps for Long inputs, used by the + operator and multiplication so sums and
        ''' products held in Long can be reduced. The result is narrowed to Integer with CType.
        ''' </summary>
        Private Overloads Shared Function GCD(ByVal den1 As Long, ByVal den2 As Long) As Integer
            ' Use Euclid's algorithm to find the GCD
            Dim swap As Long

            den1 = Math.Abs(den1)
            den2 = Math.Abs(den2)


            Do
                If den1 < den2 Then
                    ' Swap.
                    swap = den1
                    den1 = den2
                    den2 = swap
                End If

                If den2 = 0 Then Return 1

                den1 = den1 Mod den2
            Loop While den1 <> 0
            ' Return the result.
            Return CType(den2, Integer)
        End Function

        ''' <summary>
        ''' Returns a new improper fraction with whole part 0 and leaves the input untouched. A
        ''' denominator of 0 counts as 1. A negative whole part subtracts the numerator, so -2 with
        ''' 1/3 gives -6 - 1 = -7 over 3.
        ''' </summary>
        Private Overloads Shared Function MixedNumberToImproperFraction(ByVal frac As Fraction) As Fraction
            Dim numerator, denominator As Integer
            denominator = frac.Denominator
            If denominator = 0 Then denominator = 1
            If frac.CardinalNumber > 0 Then
                numerator = frac.CardinalNumber * denominator + frac.Numerator
            ElseIf frac.CardinalNumber < 0 Then
                numerator = frac.CardinalNumber * denominator - frac.Numerator
            Else
                numerator = frac.Numerator
            End If
            Dim improperFraction As New Fraction(numerator, denominator, 0)
            Return improperFraction
        End Function

        Public Overrides Function ToString() As String
            Try
                ' A zero numerator, or a denominator of 0, prints only the whole part. A
                ' denominator of 1 prints the whole value, as ToDecimal gives it: 2/1 (4/2 in
                ' lowest terms) prints 2.
                If Me._numerator = 0 Then
                    Return String.Format(CultureInfo.InvariantCulture, "{0}", Utilities.NumberToCurrentCultureFormat(Me._cardinalNumber))
                End If
                If Me._denominator = 0 Or Me._denominator = 1 Then
                    Return String.Format(CultureInfo.InvariantCulture, "{0}", Utilities.NumberToCurrentCultureFormat(Me.ToDecimal()))
                End If

                ' Otherwise numerator and denominator use invariant formatting, and only the whole
                ' part goes through NumberToCurrentCultureFormat, giving forms like 3/4 or 2 3/4.
                ' The numerator is printed as stored, so an improper or unreduced value shows as
                ' such.
                If CardinalNumber = 0 Then
                    Return String.Format(CultureInfo.InvariantCulture, "{0}/{1}", Me._numerator, Me._denominator)
                Else
                    'Mixed number
                    Return String.Format(CultureInfo.InvariantCulture, "{0} {1}/{2}", Utilities.NumberToCurrentCultureFormat(Me._cardinalNumber), Me._numerator, Me._denominator)
                End If
            Catch ex As System.FormatException
                ' Formatting failures are passed to Exceptions.Handle and yield an empty string
                ' instead of propagating.
                Exceptions.Handle(ex)
                Return String.Empty
            Catch ex As System.ArgumentNullException
                Exceptions.Handle(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Adds the fraction to the whole part, or subtracts it when the whole part is negative: -2
        ''' with 1/4 gives 0.25, negated to -0.25, plus -2 for -2.25. The / operator divides as
        ''' Double before conversion to Decimal, so 1/3 carries Double precision. A denominator of 0
        ''' yields just the whole part, and handled arithmetic failures return 0.
        ''' </summary>
        Public Function ToDecimal() As Decimal
            Try
                Dim result As Decimal
                If Me._denominator <> 0 Then
                    result = CType(Me._numerator / Me._denominator, Decimal)
                    If Me._cardinalNumber < 0 Then result = 0 - result
                    result += CType(Me._cardinalNumber, Decimal)
                Else
                    result = CType(Me._cardinalNumber, Decimal)
                End If

                Return result
            Catch ex As DivideByZeroException
                Exceptions.Handle(ex)
                Return 0
            Catch ex As ArithmeticException
                Exceptions.Handle(ex)
                Return 0
            End Try
        End Function

#End Region 'Methods

#Region "Operator Overloads"

        ''' <summary>
        ''' Adds the whole parts and the fraction parts separately, so the result can be improper: 1
        ''' 3/4 + 3/4 gives 1 6/4. If either side has no fraction part (numerator or denominator 0),
        ''' the other side's fraction is taken unchanged.
        ''' </summary>
        Public Overloads Shared Operator +(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim resultFraction As Fraction

            If fraction1.Numerator = 0 Or fraction1.Denominator = 0 Then
                resultFraction = New Fraction(fraction2.Numerator, fraction2.Denominator, fraction1.CardinalNumber + fraction2.CardinalNumber)
                Return resultFraction
            ElseIf fraction2.Numerator = 0 Or fraction2.Denominator = 0 Then
                resultFraction = New Fraction(fraction1.Numerator, fraction1.Denominator, fraction1.CardinalNumber + fraction2.CardinalNumber)
                Return resultFraction
            End If

            Dim numerator, denominator As Long
            Dim standAloneInteger As Integer
            ' Equal denominators add their numerators without reducing, so 1/4 + 1/4 gives 2/4.
            If fraction1.Denominator = fraction2.Denominator Then
                numerator = fraction1.Numerator + fraction2.Numerator
                denominator = fraction1.Denominator
                standAloneInteger = fraction1.CardinalNumber + fraction2.CardinalNumber
                resultFraction = New Fraction(CType(numerator, Integer), CType(denominator, Integer), standAloneInteger)
            Else
                ' Otherwise the code cross-multiplies and reduces by GCD: 1/2 + 1/3 gives 3 + 2 =
                ' 5 over 6. The results are held in Long and reduced by the Long overload before
                ' being narrowed back to Integer.
                numerator = fraction1.Numerator * fraction2.Denominator + fraction2.Numerator * fraction1.Denominator
                denominator = fraction1.Denominator * fraction2.Denominator
                Dim commonDivisor As Integer = GCD(numerator, denominator)
                numerator = numerator \ commonDivisor
                denominator = denominator \ commonDivisor
                standAloneInteger = fraction1.CardinalNumber + fraction2.CardinalNumber
                resultFraction = New Fraction(CType(numerator, Integer), CType(denominator, Integer), standAloneInteger)
            End If
            Return resultFraction
        End Operator

        ''' <summary>
        ''' Same steps as the + operator, but every intermediate is Integer and the Integer GCD
        ''' overload is used.
        ''' </summary>
        Public Overloads Shared Function Add(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim resultFraction As Fraction

            If fraction1.Numerator = 0 Or fraction1.Denominator = 0 Then
                resultFraction = New Fraction(fraction2.Numerator, fraction2.Denominator, fraction1.CardinalNumber + fraction2.CardinalNumber)
                Return resultFraction
            ElseIf fraction2.Numerator = 0 Or fraction2.Denominator = 0 Then
                resultFraction = New Fraction(fraction1.Numerator, fraction1.Denominator, fraction1.CardinalNumber + fraction2.CardinalNumber)
                Return resultFraction
            End If

            Dim numerator, denominator As Integer
            Dim standAloneInteger As Integer
            If fraction1.Denominator = fraction2.Denominator Then
                numerator = fraction1.Numerator + fraction2.Numerator
                denominator = fraction1.Denominator
                standAloneInteger = fraction1.CardinalNumber + fraction2.CardinalNumber
                resultFraction = New Fraction(numerator, denominator, standAloneInteger)
            Else
                numerator = fraction1.Numerator * fraction2.Denominator + fraction2.Numerator * fraction1.Denominator
                denominator = fraction1.Denominator * fraction2.Denominator
                Dim commonDivisor As Integer = GCD(numerator, denominator)
                numerator = numerator \ commonDivisor
                denominator = denominator \ commonDivisor
                standAloneInteger = fraction1.CardinalNumber + fraction2.CardinalNumber
                resultFraction = New Fraction(numerator, denominator, standAloneInteger)
            End If
            Return resultFraction
        End Function

        ''' <summary>
        ''' Unlike addition, both sides become improper fractions first, so the result always has
        ''' whole part 0 and is not reduced. Example: 1 1/2 - 1/3 becomes 3/2 - 1/3 over denominator
        ''' 6, giving 9 - 2 = 7/6.
        ''' </summary>
        Public Overloads Shared Operator -(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim frac1 As Fraction
            Dim frac2 As Fraction

            frac1 = MixedNumberToImproperFraction(fraction1)
            frac2 = MixedNumberToImproperFraction(fraction2)

            Dim denominator As Integer
            If frac1.Denominator <> frac2.Denominator Then
                denominator = frac1.Denominator * frac2.Denominator
            Else
                denominator = frac1.Denominator
            End If

            ' Each numerator is scaled by the shared denominator divided by its own, which with
            ' unlike denominators is the other side's denominator.
            Dim numerator1 As Integer = (denominator \ frac1.Denominator) * frac1.Numerator
            Dim numerator2 As Integer = (denominator \ frac2.Denominator) * frac2.Numerator

            Return New Fraction(numerator1 - numerator2, denominator, 0)
        End Operator

        ''' <summary>
        ''' Gives the same result as the - operator for callers that use a named method.
        ''' </summary>
        Public Overloads Shared Function Subtract(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim frac1 As Fraction
            Dim frac2 As Fraction

            frac1 = MixedNumberToImproperFraction(fraction1)
            frac2 = MixedNumberToImproperFraction(fraction2)

            Dim denominator As Integer
            If frac1.Denominator <> frac2.Denominator Then
                denominator = frac1.Denominator * frac2.Denominator
            Else
                denominator = frac1.Denominator
            End If

            Dim numerator1 As Integer = (denominator \ frac1.Denominator) * frac1.Numerator
            Dim numerator2 As Integer = (denominator \ frac2.Denominator) * frac2.Numerator


            Return New Fraction(numerator1 - numerator2, denominator, 0)
        End Function

        ''' <summary>
        ''' Folds each whole part into its numerator, reads a denominator of 0 as 1, and multiplies
        ''' straight across without reducing: 1 1/2 * 2/3 gives 3 * 2 over 2 * 3, or 6/6. The
        ''' products are held in Long and reduced by GCD only when one exceeds Integer.MaxValue.
        ''' Anything still too large is clamped to Integer.MaxValue, so such a result is no longer
        ''' the exact product.
        ''' </summary>
        Public Overloads Shared Operator *(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim den1 As Integer = fraction1.Denominator
            If den1 = 0 Then den1 = 1
            Dim den2 As Integer = fraction2.Denominator
            If den2 = 0 Then den2 = 1

            Dim num1 As Long = CType(fraction1.CardinalNumber * den1 + fraction1.Numerator, Long)
            Dim num2 As Long = CType(fraction2.CardinalNumber * den2 + fraction2.Numerator, Long)

            Dim numerator As Long = num1 * num2
            Dim denominator As Long = CType(den1, Long) * den2

            'Change made 7-9-2015 to reduce fraction sizes to avoid overflow
            If numerator > Integer.MaxValue OrElse denominator > Integer.MaxValue Then
                Dim commonDivisor As Integer = Fraction.GCD(numerator, denominator)
                numerator \= commonDivisor
                denominator \= commonDivisor
            End If
            If numerator > Integer.MaxValue Then numerator = Integer.MaxValue 'overflow
            If denominator > Integer.MaxValue Then denominator = Integer.MaxValue 'overflow

            Return New Fraction(CType(numerator, Integer), CType(denominator, Integer), 0)
        End Operator

        ''' <summary>
        ''' Same steps and overflow handling as the * operator.
        ''' </summary>
        Public Overloads Shared Function Multiply(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim den1 As Integer = fraction1.Denominator
            If den1 = 0 Then den1 = 1
            Dim den2 As Integer = fraction2.Denominator
            If den2 = 0 Then den2 = 1

            Dim num1 As Long = CType(fraction1.CardinalNumber * den1 + fraction1.Numerator, Long)
            Dim num2 As Long = CType(fraction2.CardinalNumber * den2 + fraction2.Numerator, Long)

            Dim numerator As Long = num1 * num2
            Dim denominator As Long = CType(den1, Long) * den2

            'Change made 7-9-2015 to reduce fraction sizes to avoid overflow
            If numerator > Integer.MaxValue OrElse denominator > Integer.MaxValue Then
                Dim commonDivisor As Integer = Fraction.GCD(numerator, denominator)
                numerator \= commonDivisor
                denominator \= commonDivisor
            End If
            If numerator > Integer.MaxValue Then numerator = Integer.MaxValue 'overflow
            If denominator > Integer.MaxValue Then denominator = Integer.MaxValue 'overflow

            Return New Fraction(CType(numerator, Integer), CType(denominator, Integer), 0)
        End Function

        ''' <summary>
        ''' Inverts the divisor and multiplies, with whole parts folded in and zero denominators
        ''' read as 1. So 1/2 divided by 3/4 gives 1 * 4 over 2 * 3, or 4/6, unreduced and with
        ''' whole part 0. Everything stays Integer, and a divisor worth 0 gives a denominator of 0.
        ''' </summary>
        Public Overloads Shared Operator /(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim den1 As Integer = fraction1.Denominator
            If den1 = 0 Then den1 = 1
            Dim den2 As Integer = fraction2.Denominator
            If den2 = 0 Then den2 = 1

            Dim num1 As Integer = fraction1.CardinalNumber * den1 + fraction1.Numerator
            Dim num2 As Integer = fraction2.CardinalNumber * den2 + fraction2.Numerator

            Return New Fraction(num1 * den2, den1 * num2, 0)
        End Operator

        ''' <summary>
        ''' Same steps as the / operator.
        ''' </summary>
        Public Overloads Shared Function Divide(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim den1 As Integer = fraction1.Denominator
            If den1 = 0 Then den1 = 1
            Dim den2 As Integer = fraction2.Denominator
            If den2 = 0 Then den2 = 1

            Dim num1 As Integer = fraction1.CardinalNumber * den1 + fraction1.Numerator
            Dim num2 As Integer = fraction2.CardinalNumber * den2 + fraction2.Numerator

            Return New Fraction(num1 * den2, den1 * num2, 0)
        End Function

        ''' <summary>
        ''' Compares stored fields, not values, so 1/2 and 2/4, or 3/2 and 1 1/2, are unequal.
        ''' Compare, &lt;= and &gt;= compare by value instead.
        ''' </summary>
        Public Overloads Shared Operator =(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1._cardinalNumber = fraction2._cardinalNumber And fraction1._numerator = fraction2._numerator And fraction1._denominator = fraction2._denominator Then
                Return True
            Else
                Return False
            End If
        End Operator

        ''' <summary>
        ''' Makes the same field-by-field test as =, but throws ArgumentNullException for a Nothing
        ''' argument.
        ''' </summary>
        Public Overloads Shared Function Equals(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            If fraction1._cardinalNumber = fraction2._cardinalNumber And fraction1._numerator = fraction2._numerator And fraction1._denominator = fraction2._denominator Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Normalizes copies as mixed numbers so the inputs stay unchanged, compares the whole
        ''' parts first, then compares the fraction parts over a common denominator. Example: 3/4
        ''' against 2/3 uses denominator 12, giving 9 against 8, so the result is True. When the
        ''' denominators match, or either is 0 (which after Normalize means a zero numerator), the
        ''' raw numerators are compared.
        ''' </summary>
        Public Overloads Shared Operator >(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim frac1 As New Fraction(fraction1._numerator, fraction1._denominator, fraction1._cardinalNumber)
            Dim frac2 As New Fraction(fraction2._numerator, fraction2._denominator, fraction2._cardinalNumber)

            frac1.Normalize(True)
            frac2.Normalize(True)

            If frac1._cardinalNumber > frac2._cardinalNumber Then
                Return True
            ElseIf frac1._cardinalNumber < frac2._cardinalNumber Then
                Return False
            End If
            Dim denominator, numerator1, numerator2 As Integer
            If Not frac1._denominator = frac2._denominator AndAlso frac1._denominator <> 0 AndAlso frac2._denominator <> 0 Then
                denominator = frac1._denominator * frac2._denominator
                numerator1 = (denominator \ frac1._denominator) * frac1._numerator
                numerator2 = (denominator \ frac2._denominator) * frac2._numerator
            Else
                numerator1 = frac1._numerator
                numerator2 = frac2._numerator
            End If
            If numerator1 > numerator2 Then
                Return True
            Else
                Return False
            End If
        End Operator

        ''' <summary>
        ''' Returns 1, 0 or -1 by the same steps as the &gt; operator. The &lt;= and &gt;= operators
        ''' are built on it, so equal values in different forms compare as 0, unlike with =.
        ''' </summary>
        Public Overloads Shared Function Compare(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Integer
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim frac1 As New Fraction(fraction1._numerator, fraction1._denominator, fraction1._cardinalNumber)
            Dim frac2 As New Fraction(fraction2._numerator, fraction2._denominator, fraction2._cardinalNumber)

            frac1.Normalize(True)
            frac2.Normalize(True)

            If frac1._cardinalNumber > frac2._cardinalNumber Then
                Return 1
            ElseIf frac1._cardinalNumber < frac2._cardinalNumber Then
                Return -1
            End If
            Dim denominator, numerator1, numerator2 As Integer
            If Not frac1._denominator = frac2._denominator AndAlso frac1._denominator <> 0 AndAlso frac2._denominator <> 0 Then
                denominator = frac1._denominator * frac2._denominator
                numerator1 = (denominator \ frac1._denominator) * frac1._numerator
                numerator2 = (denominator \ frac2._denominator) * frac2._numerator
            Else
                numerator1 = frac1._numerator
                numerator2 = frac2._numerator
            End If
            If numerator1 > numerator2 Then
                Return 1
            ElseIf numerator1 = numerator2 Then
                Return 0
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Mirrors the &gt; operator, using the same normalized copies and common-denominator test
        ''' with the inequalities reversed.
        ''' </summary>
        Public Overloads Shared Operator <(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            Dim frac1 As New Fraction(fraction1._numerator, fraction1._denominator, fraction1._cardinalNumber)
            Dim frac2 As New Fraction(fraction2._numerator, fraction2._denominator, fraction2._cardinalNumber)

            frac1.Normalize(True)
            frac2.Normalize(True)

            If frac1._cardinalNumber < frac2._cardinalNumber Then
                Return True
            ElseIf frac1._cardinalNumber > frac2._cardinalNumber Then
                Return False
            End If
            Dim denominator, numerator1, numerator2 As Integer
            If Not frac1._denominator = frac2._denominator AndAlso frac1._denominator <> 0 AndAlso frac2._denominator <> 0 Then
                denominator = frac1._denominator * frac2._denominator
                numerator1 = (denominator \ frac1._denominator) * frac1._numerator
                numerator2 = (denominator \ frac2._denominator) * frac2._numerator
            Else
                numerator1 = frac1._numerator
                numerator2 = frac2._numerator
            End If
            If numerator1 < numerator2 Then
                Return True
            Else
                Return False
            End If
        End Operator

        Public Overloads Shared Operator <=(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            ' Compares by value, so equal values in different forms count as equal.
            If Compare(fraction1, fraction2) <= 0 Then Return True

            Return False
        End Operator

        Public Overloads Shared Operator >=(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction1))
            ElseIf fraction2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(fraction2))
            End If

            ' Compares by value, so equal values in different forms count as equal.
            If Compare(fraction1, fraction2) >= 0 Then Return True

            Return False
        End Operator

        ''' <summary>
        ''' Negates the = field test, so equal values in different forms count as different.
        ''' </summary>
        Public Overloads Shared Operator <>(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
            If fraction1._cardinalNumber = fraction2._cardinalNumber And fraction1._numerator = fraction2._numerator And fraction1._denominator = fraction2._denominator Then
                Return False
            Else
                Return True
            End If
        End Operator

#End Region 'Operator Overloads

#Region "ICloneable Members"

        ''' <summary>
        ''' A memberwise copy is fully independent here, since every field is an Integer or a
        ''' Boolean.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

#End Region 'ICloneable Members

#Region "XML"

        ''' <summary>
        ''' Writes one fraction element whose first three attributes are whole number, numerator and
        ''' denominator, in invariant culture, followed by the two flags. ReadXml takes the first
        ''' three by position, so their order must stay. A Nothing writer is returned as it is, with
        ''' nothing written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Return writer
            writer.WriteStartElement("fraction")

            writer.WriteAttributeString("wholeNumber", CardinalNumber.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("numerator", Numerator.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("denominator", Denominator.ToString(CultureInfo.InvariantCulture))
            ' EquivalentFractionsValueSet.ReadFraction reads the hidden flags by position, the
            ' numerator's first. Saved files hold them in this order under these names, so keep both.
            writer.WriteAttributeString("hiddenDenominator", CStr(HiddenNumerator))
            writer.WriteAttributeString("hiddenNumerator", CStr(HiddenDenominator))
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Expects the iterator's current node to be the parent of the fraction element. It moves
        ''' to the first child element and takes that element's first three attributes by position
        ''' as whole number, numerator and denominator. Attribute names are not checked, and the
        ''' hidden flags and AllowCardinalNumberZero keep their current values.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            Dim iterator2 As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            iterator2.MoveNext()
            iterator2.Current.MoveToFirstAttribute()
            Me.CardinalNumber = Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
            iterator2.Current.MoveToNextAttribute()
            Me.Numerator = Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
            iterator2.Current.MoveToNextAttribute()
            Me.Denominator = Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)

        End Sub

#End Region 'XML

    End Class 'Fraction

    ''' <summary>
    ''' Fractions has no setter, so callers change the group's contents through the returned
    ''' collection reference; only Clone gives a group a different collection.
    ''' </summary>
    Public Class FractionGroup
        Implements ICloneable

        Const M_ModuleName As String = "FractionGroup"

#Region "Properties"

        Private _fractions As New TCollection(Of Fraction)

        Public ReadOnly Property Fractions() As TCollection(Of Fraction)
            Get
                Return Me._fractions
            End Get
        End Property

#End Region 'Properties

#Region "ICloneable Members"

        ''' <summary>
        ''' MemberwiseClone alone would leave both groups sharing one collection, so the copy gets
        ''' the result of the collection's own Clone instead.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newFractionGroup As FractionGroup = CType(Me.MemberwiseClone(), FractionGroup)
            newFractionGroup._fractions = CType(Me.Fractions.Clone, TCollection(Of Fraction))

            Return newFractionGroup
        End Function

#End Region 'ICloneable Members

    End Class 'FractionGroup
End Namespace
