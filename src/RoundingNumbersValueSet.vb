' Holds one number to be rounded: its value, display precision, currency flag, the chosen place to
' round to and the rounded result. A round-to point is chosen by matching a place-value string
' against the numeric digits in DigitizedNumber; the match marks that digit and copies its RoundTo
' and RoundingDecimals onto this object. RoundValue then uses CanBeRounded and RoundingMethod to
' fill RoundedValue, so a SetRoundToPoint overload must run first. FormattedValue renders the
' original value and GetFormattedAnswer the rounded one, both following the currency flag and the
' digit-grouping setting. WriteXml and ReadXml persist five fields as attributes, and Clone gives
' the copy its own digit breakdown.
Imports System.Xml
Imports System.Xml.XPath

Public Class RoundingNumbersValueSet
    Implements ICloneable
#Region " Constructor "

    Sub New()

    End Sub

#End Region

#Region " Property Procedures "

    Private _number As Long
    Public Property Number() As Long
        Get
            Return _number
        End Get
        Set(ByVal value As Long)
            _number = value
        End Set
    End Property

    Private _decimalPlaces As Integer
    ''' <summary>
    ''' Precision for grouped non-currency output: 2 yields the format "n2"/"N2".
    ''' </summary>
    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Private _isCurrency As Boolean
    Public Property IsCurrency() As Boolean
        Get
            Return _isCurrency
        End Get
        Set(ByVal value As Boolean)
            _isCurrency = value
        End Set
    End Property

    Private _roundingDecimals As Integer
    ''' <summary>
    ''' Filled from the matched digit by CanRoundToSelection and passed to the rounding helpers in
    ''' RoundValue.
    ''' </summary>
    Public Property RoundingDecimals() As Integer
        Get
            Return _roundingDecimals
        End Get
        Set(ByVal value As Integer)
            _roundingDecimals = value
        End Set
    End Property

    Private _decimalValue As Decimal
    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As Decimal)
            _decimalValue = value
        End Set
    End Property

    Private _roundTo As String = String.Empty
    Public Property RoundTo() As String
        Get
            Return _roundTo
        End Get
        Set(ByVal value As String)
            _roundTo = value
        End Set
    End Property

    Private _canBeRounded As Boolean
    Public Property CanBeRounded() As Boolean
        Get
            Return _canBeRounded
        End Get
        Set(ByVal value As Boolean)
            _canBeRounded = value
        End Set
    End Property

    Private _roundedValue As Decimal
    Public Property RoundedValue() As Decimal
        Get
            Return _roundedValue
        End Get
        Set(ByVal value As Decimal)
            _roundedValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as a new instance so Digits can be scanned without a prior assignment; its digits
    ''' must be populated before a SetRoundToPoint call can match anything.
    ''' </summary>
    Private _digitizedNumber As MyMath.DigitizedNumber = New MyMath.DigitizedNumber
    Public Property DigitizedNumber() As MyMath.DigitizedNumber
        Get
            Return _digitizedNumber
        End Get
        Set(ByVal value As MyMath.DigitizedNumber)
            _digitizedNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Only the exact text "Common" selects away-from-zero rounding; any other value, including the
    ''' empty default, takes the to-even branch in RoundValue.
    ''' </summary>
    Private _roundingMethod As String = String.Empty
    Public Property RoundingMethod() As String
        Get
            Return _roundingMethod
        End Get
        Set(ByVal value As String)
            _roundingMethod = value
        End Set
    End Property

#End Region

#Region " Functions "

    ''' <summary>
    ''' Makes 101 attempts (0 To 100 inclusive), each drawing a random entry from the collection and
    ''' scanning for a numeric digit whose PlaceValue equals it. If no attempt matches, CanBeRounded
    ''' ends False and RoundTo and RoundingDecimals keep whatever they held before.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal selectedRoundToCollection As ArrayList)
        Dim randomRoundTo As Integer
        Dim roundToSelection As String = String.Empty
        Dim counter As Integer

        Dim loopLimit As Integer = 100

        For counter = 0 To loopLimit
            randomRoundTo = MyMath.Utilities.GetRandomInteger(0, selectedRoundToCollection.Count)
            roundToSelection = selectedRoundToCollection(randomRoundTo).ToString
            ' Reset on every attempt so a failed draw cannot inherit a success from an earlier
            ' one.
            CanBeRounded = False
            For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
                If DigitizedNumber.Digits(i).NumericValue = True Then
                    ' The first matching digit wins; Exit For stops the scan, so a successful pass
                    ' marks one digit Selected. Selected flags set by earlier calls are not
                    ' cleared here.
                    If CanRoundToSelection(DigitizedNumber.Digits(i), roundToSelection) Then
                        CanBeRounded = True
                        Exit For
                    End If
                End If
            Next

            If CanBeRounded Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same scan with a fixed selection; since the selection is the same on every pass, each pass
    ''' yields the same match or no match.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal selectedRoundTo As String)

        Dim counter As Integer
        Dim loopLimit As Integer = 100
        For counter = 0 To loopLimit

            CanBeRounded = False

            For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
                If DigitizedNumber.Digits(i).NumericValue = True Then
                    If CanRoundToSelection(DigitizedNumber.Digits(i), selectedRoundTo) Then
                        CanBeRounded = True
                        Exit For
                    End If
                End If
            Next

            If CanBeRounded Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' With no matched round-to point the value passes through unchanged, e.g. DecimalValue 12.34
    ''' leaves RoundedValue 12.34.
    ''' </summary>
    Public Sub RoundValue()
        If CanBeRounded Then
            If RoundingMethod = "Common" Then
                Me.RoundedValue = MyMath.Utilities.RoundMidPointAwayFromZero(Me.DecimalValue, Me.RoundingDecimals)
            Else
                RoundedValue = MyMath.Utilities.RoundMidPointToEven(DecimalValue, RoundingDecimals)
            End If
        Else
            RoundedValue = DecimalValue
        End If
    End Sub

    Public Function FormattedValue() As String
        Dim value As String

        ' With grouping on, currency is forced to two decimals by "C2"; with it off, "C" uses the
        ' culture's currency decimals and every occurrence of the separator character from the
        ' helper is stripped, so with "," an en-US value 1234.5 goes from "$1,234.50" to
        ' "$1234.50".
        If IsCurrency Then
            If FormWorkspace.AppSettings.DigitGrouping Then
                value = DecimalValue.ToString("C2", Globalization.CultureInfo.CurrentCulture)
            Else
                Dim currentSymbol As Char = MyMath.Utilities.GetCurrentCurrencyGroupSeparator
                Dim valueText As String = DecimalValue.ToString("C", Globalization.CultureInfo.CurrentCulture)
                value = System.Text.RegularExpressions.Regex.Replace(valueText, System.Text.RegularExpressions.Regex.Escape(currentSymbol), "")
            End If
        Else
            If FormWorkspace.AppSettings.DigitGrouping Then
                Dim format As String
                format = "n" & DecimalPlaces
                value = DecimalValue.ToString(format, Globalization.CultureInfo.CurrentCulture)
            Else
                ' Without grouping, DecimalPlaces is ignored and the culture's default decimal
                ' text is used.
                value = DecimalValue.ToString
            End If
        End If


        Return value
    End Function

    ''' <summary>
    ''' Mirrors FormattedValue but renders RoundedValue. For a non-currency value with DecimalPlaces
    ''' above zero, or with grouping off, the text is also passed through the trailing-zero helper;
    ''' the N0 branch has no decimal part to trim.
    ''' </summary>
    Public Function GetFormattedAnswer() As String

        Dim value As String = String.Empty
        If IsCurrency Then
            If FormWorkspace.AppSettings.DigitGrouping Then
                value = RoundedValue.ToString("C2", Globalization.CultureInfo.CurrentCulture)
            Else
                Dim currentSymbol As Char = MyMath.Utilities.GetCurrentCurrencyGroupSeparator
                Dim valueText As String = RoundedValue.ToString("C", Globalization.CultureInfo.CurrentCulture)
                value = System.Text.RegularExpressions.Regex.Replace(valueText, System.Text.RegularExpressions.Regex.Escape(currentSymbol), "")
            End If
        Else

            If FormWorkspace.AppSettings.DigitGrouping Then
                If DecimalPlaces = 0 Then
                    value = RoundedValue.ToString("N0", Globalization.CultureInfo.CurrentCulture)
                Else
                    Dim format As String
                    format = "N" & DecimalPlaces
                    value = RoundedValue.ToString(format, Globalization.CultureInfo.CurrentCulture)
                    value = MyMath.Utilities.RemoveTrailingDecimalZerosInString(value)
                End If

            Else
                value = RoundedValue.ToString
                value = MyMath.Utilities.RemoveTrailingDecimalZerosInString(value)
            End If
        End If

        Return value
    End Function

    ''' <summary>
    ''' Besides answering, a match has side effects: it marks the digit Selected and copies RoundTo
    ''' and RoundingDecimals onto this object, which is what SetRoundToPoint relies on.
    ''' </summary>
    Private Function CanRoundToSelection(ByVal digit As MyMath.Digit, ByVal selectedRoundTo As String) As Boolean
        Dim result As Boolean

        If digit.PlaceValue = selectedRoundTo Then
            digit.Selected = True
            RoundTo = selectedRoundTo
            RoundingDecimals = digit.RoundingDecimals
            result = True
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only the digit breakdown is cleared; value, precision, method, flags and results keep their
    ''' values.
    ''' </summary>
    Public Sub Clear()
        DigitizedNumber.Clear()
    End Sub

#End Region

#Region " Save Methods "

    ''' <summary>
    ''' Attribute order matters because ReadXml reads by position. Numbers use the invariant culture
    ''' so a file reads the same under any locale, and CStr gives "True"/"False", which CBool reads
    ''' back. Number, RoundingDecimals, CanBeRounded, RoundedValue and DigitizedNumber are not
    ''' written. A null writer is returned with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("doubleValue", Me.DecimalValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", Me.DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("roundingMethod", Me.RoundingMethod)
            writer.WriteAttributeString("roundTo", Me.RoundTo)
            writer.WriteAttributeString("isCurrency", CStr(Me.IsCurrency))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes strictly in the order WriteXml wrote them; the Move results are not
    ''' checked, so the element must carry all five in that order. Fields not saved keep their
    ''' current values and must be rebuilt by the caller.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            DecimalPlaces = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            RoundingMethod = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            RoundTo = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            IsCurrency = CBool(iterator.Current.Value)

        End If
    End Sub

#End Region

#Region " Cloneable "

    ''' <summary>
    ''' MemberwiseClone copies every field, then DigitizedNumber is replaced by the result of its
    ''' own Clone, so Selected flags set on the copy's digits by SetRoundToPoint land on a different
    ''' object from the original's.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim other As RoundingNumbersValueSet = CType(Me.MemberwiseClone, RoundingNumbersValueSet)
        other.DigitizedNumber = CType(Me.DigitizedNumber.Clone, MyMath.DigitizedNumber)
        Return other
    End Function

#End Region

End Class
