' Builds a one-step pre-algebra equation in a single unknown and renders it as text, together with
' a matching answer line. The caller sets Operation, Number, Variable, Factor, VariableLetter and
' VariableSide, then calls CalculateSolution. That method may change Number, Variable and Factor
' so that subtraction results are not negative and division comes out exact, and it then fills
' Expression and Answer. WriteXml and ReadXml persist only Expression and Answer, so a reloaded
' set holds the text but not the operands.
Imports System.Xml
Imports System.Xml.XPath

Namespace Algebra
Public Class PreAlgebraEquations1SideValueSet
    Implements ICloneable

    Private _operation As String
    Private _number As Decimal
    Private _variable As Decimal
    Private _factor As Decimal
    Private _variableLetter As String
    Private _variablePosition As Int32
    ''' <summary>
    ''' Zero puts the operation on the left of the equals sign and the result on the right; any
    ''' other value reverses the two sides.
    ''' </summary>
    Private _variableSide As Int32
    Private _answer As String
    Private _expression As String

    ''' <summary>
    ''' Strings start empty rather than Nothing, so the concatenations in CalculateSolution never
    ''' meet a null; numeric fields start at zero.
    ''' </summary>
    Public Sub New()
        _operation = String.Empty
        _variableLetter = String.Empty
        _answer = String.Empty
        _expression = String.Empty
    End Sub

    Public Property Operation As String
        Get
            Return _operation
        End Get
        Set(ByVal value As String)
            _operation = value
        End Set
    End Property

    Public Property Number As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property

    Public Property Variable As Decimal
        Get
            Return _variable
        End Get
        Set(ByVal value As Decimal)
            _variable = value
        End Set
    End Property

    Public Property Factor As Decimal
        Get
            Return _factor
        End Get
        Set(ByVal value As Decimal)
            _factor = value
        End Set
    End Property

    Public Property VariableLetter As String
        Get
            Return _variableLetter
        End Get
        Set(ByVal value As String)
            _variableLetter = value
        End Set
    End Property

    Public Property VariablePosition As Int32
        Get
            Return _variablePosition
        End Get
        Set(ByVal value As Int32)
            _variablePosition = value
        End Set
    End Property

    Public Property VariableSide As Int32
        Get
            Return _variableSide
        End Get
        Set(ByVal value As Int32)
            _variableSide = value
        End Set
    End Property

    Public Property Answer As String
        Get
            Return _answer
        End Get
        Set(ByVal value As String)
            _answer = value
        End Set
    End Property

    Public Property Expression As String
        Get
            Return _expression
        End Get
        Set(ByVal value As String)
            _expression = value
        End Set
    End Property

    Public Sub CalculateSolution()
        Dim operationSymbol As String = String.Empty
        Dim variablePart As String = String.Empty
        Dim numberPart As String = String.Empty
        Dim factorPart As String = String.Empty
        Dim result As String = String.Empty
        Dim rand = 0

        ' The single draw chooses the layout: 0 puts the letter term before the number, any other
        ' value puts the number first. The same draw decides which subtraction operand is kept
        ' larger and which division operand is the divisor, so it must happen before the Select.
        rand = ZallaLor.MathResourceStudio6.MyMath.Utilities.GetRandomInteger(0, 2)

        ' An unmatched operation leaves the symbol and result empty, but Expression and Answer are
        ' still built.
        Select Case _operation
            Case "addition"
                operationSymbol = My.Resources.Resources.SymbolAddition

                result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number + _variable)
            Case "subtraction"
                Dim tempSwap As Decimal = _variable
                Dim tempOtherSwap As Decimal = _number

                ' With the letter first the equation reads letter minus number, so the values are
                ' swapped to keep the letter the larger. For example, variable 3 and number 8
                ' become 8 and 3, giving "x − 3 = 5" with answer x = 8.
                If rand = 0 Then
                    If _variable < _number Then
                        _variable = tempOtherSwap
                        _number = tempSwap
                    End If

                    result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_variable - _number)
                Else
                    If _variable > _number Then
                        _variable = tempOtherSwap
                        _number = tempSwap
                    End If

                    result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number - _variable)
                End If

                operationSymbol = My.Resources.Resources.SymbolSubtraction
            Case "multiplication"
                operationSymbol = My.Resources.Resources.SymbolMultiplication

                result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number * _variable)
            Case "division"
                ' Number is the divisor here. Replacing the unknown with the product makes the
                ' quotient exact: number 4, variable 3 becomes variable 12, giving "x ÷ 4 = 3"
                ' with answer 12. A zero divisor is replaced by 2 first.
                If rand = 0 Then
                    If _number = 0 Then
                        _number = 2
                    End If

                    _variable = (_number * _variable)

                    result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_variable / _number)
                Else
                    ' The unknown is the divisor here. Number 4, variable 3 becomes number 12,
                    ' giving "12 ÷ x = 4" with answer 3.
                    If _variable = 0 Then
                        _variable = 2
                    End If

                    _number = (_number * _variable)

                    result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number / _variable)
                End If

                operationSymbol = ZallaLor.MathResourceStudio6.MyMath.Utilities.GetHorizontalDivisionFormat()
            ' The factor is written in front of the letter as a coefficient. Factor 3, number 2
            ' and variable 5 give "3x + 2 = 17".
            Case "multiplicationAddition"
                operationSymbol = My.Resources.Resources.SymbolAddition
                factorPart = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_factor)

                result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number + (_factor * _variable))
            Case "multiplicationSubtraction"
                If rand = 0 Then
                    ' Raises the smaller of variable and factor (factor on a tie) until the
                    ' product reaches number. With number 20, variable 3 and factor 4: 12 becomes
                    ' 16 and then 20, and the result is 0.
                    While _number > (_variable * _factor)
                        If _variable < _factor Then
                            _variable = _variable + 1
                        Else
                            _factor = _factor + 1
                        End If
                    End While

                    result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat((_factor * _variable) - _number)
                Else
                    ' Number rises in steps of 10 until it covers the product. With number 7,
                    ' factor 2 and variable 4, number becomes 17, giving "17 − 2x = 9".
                    While _number < (_variable * _factor)
                        _number += 10
                    End While

                    result = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number - (_factor * _variable))
                End If

                factorPart = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_factor)
                operationSymbol = My.Resources.Resources.SymbolSubtraction
        End Select

        ' In the other branch the names swap roles: variablePart holds the plain number and
        ' numberPart holds the letter term.
        If rand = 0 Then
            variablePart = factorPart & _variableLetter
            numberPart = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number)
        Else
            variablePart = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_number)
            numberPart = factorPart & _variableLetter
        End If

        If _variableSide = 0 Then
            _expression = (variablePart & " " & operationSymbol & " " & numberPart & " " & My.Resources.Resources.SymbolEquivalent & " " & result)
        Else
            _expression = (result & " " & My.Resources.Resources.SymbolEquivalent & " " & variablePart & " " & operationSymbol & " " & numberPart)
        End If

        ' Built from _variable after any adjustment above, so the answer matches the printed
        ' equation.
        _answer = (_variableLetter & " " & My.Resources.Resources.SymbolEquivalent & " " & ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(_variable))
    End Sub

    ''' <summary>
    ''' Writes nothing when writer is Nothing. It returns the same writer so calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("expression", Expression)
            writer.WriteAttributeString("answer", Answer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Reads by position, not by name: the first attribute must be expression and the
            ' second answer, which is the order WriteXml writes them.
            iterator.Current.MoveToFirstAttribute()
            Expression = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Answer = iterator.Current.Value
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a value type or an immutable string, so the copy can be recalculated
        ' without affecting the original.
        Return Me.MemberwiseClone
    End Function
End Class
End Namespace
