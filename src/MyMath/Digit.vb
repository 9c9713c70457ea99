' Holds one character of a formatted number as PlaceValueDigitizedNumber.NumberToDigits produces
' it: the character, whether it is a digit, and its place-value phrase such as "3 tenths".
' Selected and RoundingDecimals are stored values with no logic of their own here.
Namespace MyMath
Public Class Digit
    Implements ICloneable

    Private _stringValue As String
    ''' <summary>
    ''' Stays Nothing for characters that are not digits, and for digits whose place falls outside
    ''' hundred thousandths to trillions.
    ''' </summary>
    Private _placeValue As String
    Private _numericValue As Boolean
    Private _selected As Boolean
    Private _roundingDecimals As Integer

#Region "Properties"

    Public Property StringValue() As String
        Get
            Return _stringValue
        End Get
        Set(ByVal value As String)
            _stringValue = value
        End Set
    End Property

    Public Property PlaceValue() As String
        Get
            Return _placeValue
        End Get
        Set(ByVal value As String)
            _placeValue = value
        End Set
    End Property

    Public Property NumericValue() As Boolean
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Boolean)
            _numericValue = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
        End Set
    End Property
    ''' <summary>
    ''' The decimals argument that rounds a number to this digit's place: 2 for hundredths, 0 for
    ''' ones, -1 for tens.
    ''' </summary>
    Public Property RoundingDecimals() As Integer
        Get
            Return _roundingDecimals
        End Get
        Set(ByVal value As Integer)
            _roundingDecimals = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' A shallow copy is a full copy here, because every field is a String, Boolean or Integer and
    ''' strings are immutable.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

#End Region
End Class
End Namespace
