Imports System.Globalization

Namespace MyMath
    ''' <summary>
    ''' One number of an exercise. GeneratedValue holds the digits as drawn and ModifiedValue the
    ''' digits after rounding or adjusting; DecimalPlaces says how many of them stand after the
    ''' decimal point, so 1234 with 2 places is 12.34 (DecimalValue). FormattedValue is the text
    ''' shown, in the current culture.
    ''' </summary>
    Public Class Number
        Implements ICloneable

        Private _generatedValue As Long
        Private _modifiedValue As Decimal
        Private _decimalPlaces As Integer
        Private _decimalValue As Decimal
        Private _formattedValue As String = String.Empty
        Private _currency As Boolean
        Private _decimalPadding As Boolean
        Private _rounded As Boolean
        Private _numberType As NumberTypeEnumeration

#Region "Properties"

        Public Property GeneratedValue() As Long
            Get
                Return _generatedValue
            End Get
            Set(ByVal value As Long)
                _generatedValue = value
            End Set
        End Property

        Public Property ModifiedValue() As Decimal
            Get
                Return _modifiedValue
            End Get
            Set(ByVal value As Decimal)
                _modifiedValue = value
            End Set
        End Property

        Public Property DecimalPlaces() As Integer
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal value As Integer)
                _decimalPlaces = value
            End Set
        End Property

        Public Property DecimalValue() As Decimal
            Get
                Return _decimalValue
            End Get
            Set(ByVal value As Decimal)
                _decimalValue = value
            End Set
        End Property

        Public Property FormattedValue() As String
            Get
                Return _formattedValue
            End Get
            Set(ByVal value As String)
                _formattedValue = value
            End Set
        End Property

        ''' <summary>
        ''' Shown as money, with the current culture's currency symbol.
        ''' </summary>
        Public Property Currency() As Boolean
            Get
                Return _currency
            End Get
            Set(ByVal value As Boolean)
                _currency = value
            End Set
        End Property

        ''' <summary>
        ''' True shows all DecimalPlaces places (2.50, so stacked numbers line up); False drops
        ''' trailing decimal zeros (2.5).
        ''' </summary>
        Public Property DecimalPadding() As Boolean
            Get
                Return _decimalPadding
            End Get
            Set(ByVal value As Boolean)
                _decimalPadding = value
            End Set
        End Property

        Public Property Rounded() As Boolean
            Get
                Return _rounded
            End Get
            Set(ByVal value As Boolean)
                _rounded = value
            End Set
        End Property

        Public Property NumberType() As NumberTypeEnumeration
            Get
                Return _numberType
            End Get
            Set(ByVal value As NumberTypeEnumeration)
                _numberType = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Places the decimal point into ModifiedValue (1234 with 2 places gives 12.34) and formats
        ''' the result.
        ''' </summary>
        Public Sub SetDecimalFormatting()
            ' Multiplying by 0.01 (scale 2) keeps the places: 120 gives 1.20, not 1.2.
            _decimalValue = _modifiedValue * New Decimal(1, 0, 0, False, CByte(_decimalPlaces))
            SetFormatting()
        End Sub

        ''' <summary>
        ''' Builds FormattedValue from DecimalValue: money in the culture's currency form, other
        ''' numbers with digit grouping and DecimalPlaces places (or fewer without padding).
        ''' </summary>
        Public Sub SetFormatting()
            Dim places As String = _decimalPlaces.ToString(CultureInfo.InvariantCulture)
            If _currency Then
                _formattedValue = _decimalValue.ToString("C" & places, CultureInfo.CurrentCulture)
            Else
                _formattedValue = _decimalValue.ToString("N" & places, CultureInfo.CurrentCulture)
                If Not _decimalPadding Then
                    _formattedValue = Utilities.RemoveTrailingDecimalZerosInString(_formattedValue)
                End If
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

#End Region
    End Class
End Namespace
