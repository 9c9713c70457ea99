' Stand-in for the Bestcode MathParser library: evaluates the arithmetic text that the program
' builds (numbers, + - * / ^, unary signs, and ( ) [ ] { } as brackets).
Imports System.Globalization

Namespace Bestcode.MathParser

    ''' <summary>Thrown when Expression can't be read or evaluated.</summary>
    Public Class ParserException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Evaluates Expression when ValueAsString is read. Numbers use CultureInfo's decimal separator
    ''' (the invariant culture: a point). ^ binds tightest and groups to the right; * and / before
    ''' + and -.
    ''' </summary>
    Public Class MathParser

        Private _text As String = String.Empty
        Private _position As Integer

        Public Property Expression As String = String.Empty

        Public ReadOnly Property CultureInfo As CultureInfo
            Get
                Return CultureInfo.InvariantCulture
            End Get
        End Property

        ''' <summary>
        ''' The value of Expression, written in CultureInfo: to 15 significant digits (0.1+0.2 gives
        ''' 0.3), or in full past Decimal's range.
        ''' </summary>
        Public ReadOnly Property ValueAsString As String
            Get
                Dim result As Double = Evaluate()
                If Math.Abs(result) < 7.9E+28 Then Return CDec(result).ToString(CultureInfo)
                Return result.ToString("R", CultureInfo)
            End Get
        End Property

        Private Function Evaluate() As Double
            If Expression Is Nothing Then Throw New ParserException("Expression is empty.")
            _text = Expression.Replace(" ", String.Empty)
            _position = 0
            If _text.Length = 0 Then Throw New ParserException("Expression is empty.")
            Dim result As Double = ReadSum()
            If _position < _text.Length Then Throw New ParserException("Unexpected character '" & _text(_position) & "' at position " & (_position + 1) & ".")
            If Double.IsNaN(result) OrElse Double.IsInfinity(result) Then Throw New ParserException("Result is undefined.")
            Return result
        End Function

        Private Function ReadSum() As Double
            Dim result As Double = ReadProduct()
            While _position < _text.Length AndAlso (_text(_position) = "+"c OrElse _text(_position) = "-"c)
                _position += 1
                If _text(_position - 1) = "+"c Then result += ReadProduct() Else result -= ReadProduct()
            End While
            Return result
        End Function

        Private Function ReadProduct() As Double
            Dim result As Double = ReadPower()
            While _position < _text.Length AndAlso (_text(_position) = "*"c OrElse _text(_position) = "/"c)
                _position += 1
                If _text(_position - 1) = "*"c Then
                    result *= ReadPower()
                Else
                    Dim divisor As Double = ReadPower()
                    If divisor = 0 Then Throw New ParserException("Division by zero.")
                    result /= divisor
                End If
            End While
            Return result
        End Function

        Private Function ReadPower() As Double
            Dim base As Double = ReadUnary()
            If _position < _text.Length AndAlso _text(_position) = "^"c Then
                _position += 1
                Return Math.Pow(base, ReadPower())
            End If
            Return base
        End Function

        Private Function ReadUnary() As Double
            If _position < _text.Length AndAlso _text(_position) = "-"c Then
                _position += 1
                Return -ReadUnary()
            End If
            If _position < _text.Length AndAlso _text(_position) = "+"c Then
                _position += 1
                Return ReadUnary()
            End If
            Return ReadAtom()
        End Function

        ''' <summary>
        ''' In this stub an atom is only a bracketed sum or a run of digits and separators, so a
        ''' name such as sin or x throws ParserException, unlike the Bestcode parser, which reads
        ''' built-in functions and variables.
        ''' </summary>
        Private Function ReadAtom() As Double
            If _position >= _text.Length Then Throw New ParserException("Unexpected end of expression.")
            Dim opener As Integer = "([{".IndexOf(_text(_position))
            If opener >= 0 Then
                _position += 1
                Dim inner As Double = ReadSum()
                If _position >= _text.Length OrElse _text(_position) <> ")]}"(opener) Then Throw New ParserException("Missing '" & ")]}"(opener) & "'.")
                _position += 1
                Return inner
            End If

            Dim start As Integer = _position
            Dim separator As Char = CultureInfo.NumberFormat.NumberDecimalSeparator(0)
            While _position < _text.Length AndAlso (Char.IsDigit(_text(_position)) OrElse _text(_position) = separator)
                _position += 1
            End While
            Dim number As Double
            If Not Double.TryParse(_text.Substring(start, _position - start), NumberStyles.AllowDecimalPoint, CultureInfo, number) Then
                Throw New ParserException("Number expected at position " & (start + 1) & ".")
            End If
            Return number
        End Function

    End Class

End Namespace
