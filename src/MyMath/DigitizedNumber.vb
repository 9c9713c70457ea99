Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MyMath
    ''' <summary>
    ''' A formatted number split into one Digit per character, left to right, for rounding
    ''' exercises. Each numeric digit gets the name of its place as the round-to list of
    ''' RoundingNumbers writes it ("Ten (10)") and the decimals that round to that place.
    ''' </summary>
    Public Class DigitizedNumber
        Implements ICloneable

        ''' <summary>
        ''' Place names from thousandths (index 0) up to billions (index 12).
        ''' </summary>
        Private Shared ReadOnly PlaceNames() As String = {"Thousandth (0.001)", "Hundredth (0.01)", "Tenth (0.1)", "One (1)", "Ten (10)", "Hundred (100)", "Thousand (1000)", "Ten Thousand (10000)", "Hundred Thousand (100000)", "Million (1000000)", "Ten Million (10000000)", "Hundred Million (100000000)", "Billion (1000000000)"}

        Private _digits As New TCollection(Of Digit)

#Region "Properties"

        Public ReadOnly Property Digits() As TCollection(Of Digit)
            Get
                Return _digits
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Replaces the digits with those of formattedValue. The last numeric character is the
        ''' place decimalPlaces after the point; separators and signs are kept with NumericValue
        ''' False. For example "1,234.5" with 1 place gives 5 as Tenth and 4 as One.
        ''' </summary>
        Public Sub NumberToDigits(ByVal formattedValue As String, ByVal decimalPlaces As Integer)
            _digits.Clear()
            Dim place As Integer = -decimalPlaces
            For index As Integer = formattedValue.Length - 1 To 0 Step -1
                Dim newDigit As New Digit
                newDigit.StringValue = formattedValue.Substring(index, 1)
                If Char.IsDigit(formattedValue, index) Then
                    newDigit.NumericValue = True
                    newDigit.RoundingDecimals = -place
                    If place + 3 >= 0 AndAlso place + 3 < PlaceNames.Length Then
                        newDigit.PlaceValue = PlaceNames(place + 3)
                    End If
                    place += 1
                End If
                _digits.Insert(0, newDigit)
            Next
        End Sub

        Public Sub Clear()
            _digits.Clear()
        End Sub

        ''' <summary>
        ''' The copy has its own digits.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As DigitizedNumber = CType(Me.MemberwiseClone(), DigitizedNumber)
            copy._digits = CType(_digits.Clone(), TCollection(Of Digit))
            Return copy
        End Function

#End Region
    End Class
End Namespace
