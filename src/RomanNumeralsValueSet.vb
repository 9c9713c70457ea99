''' <summary>
''' Holds one Roman numeral exercise's number, its question and answer text, and the conversion
''' direction; RomanNumeralsExercise.Edit fills Question and Answer from NumericValue and
''' ArabicToRoman. Question and Answer stay Nothing until set. Clone gives an independent copy
''' because every field is an Integer, a Boolean or an immutable String.
''' </summary>
Public Class RomanNumeralsValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Private _question As String
    Property Question() As String
        Get
            Return _question
        End Get
        Set(ByVal value As String)
            _question = value
        End Set
    End Property

    Private _answer As String
    Property Answer() As String
        Get
            Return _answer
        End Get
        Set(ByVal value As String)
            _answer = value
        End Set
    End Property

    Private _arabicToRoman As Boolean
    Property ArabicToRoman() As Boolean
        Get
            Return _arabicToRoman
        End Get
        Set(ByVal value As Boolean)
            _arabicToRoman = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        'shallow copy
        Return Me.MemberwiseClone()
    End Function

End Class
