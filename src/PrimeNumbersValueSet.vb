' Holds the number for a prime-numbers exercise and its solution text, which is built from
' Utilities.PrimeFactors and Utilities.IsNumberPrime. Only the number is stored in XML, so
' Solution has to be rebuilt with CalculateSolution once the number is read back in.
Imports System.Text
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml.XPath
Imports System.Xml

Public Class PrimeNumbersValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Private _solution As String

    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    ''' <summary>
    ''' For example, if PrimeFactors returns 2, 2 and 3 and IsNumberPrime is False, the result is
    ''' the three factors joined by the multiplication symbol, followed by " (No)".
    ''' </summary>
    Public Sub CalculateSolution()
        Dim factors(0) As Long
        Dim sb As New StringBuilder

        factors = Utilities.PrimeFactors(NumericValue)

        For x = 0 To factors.Length - 1
            ' The last factor gets no trailing multiplication symbol.
            If x = factors.Length - 1 Then
                sb.Append(factors(x).ToString("n0", Globalization.CultureInfo.CurrentCulture))
            Else
                sb.Append(factors(x).ToString("n0", Globalization.CultureInfo.CurrentCulture) & My.Resources.SymbolMultiplication)
            End If
        Next

        Dim strIsPrime As String = String.Empty
        If Utilities.IsNumberPrime(NumericValue) Then
            strIsPrime = "Yes"
        Else
            strIsPrime = "No"
        End If

        sb.Append(" (" & strIsPrime & ")")

        Me.Solution = sb.ToString
    End Sub

    ''' <summary>
    ''' Writes only numericValue, formatted with the invariant culture so that it reads back the
    ''' same under any culture.
    ''' </summary>
    Public Shadows Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")   ' Start the valueSet node.
            writer.WriteAttributeString("numericValue", Me.NumericValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()                    ' End the valueSet node.
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Reads the first attribute of the current node, which matches WriteXml writing
            ' numericValue as the only attribute.
            iterator.Current.MoveToFirstAttribute()
            Me.NumericValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is enough here because the fields are an Integer and a string.
        Return Me.MemberwiseClone
    End Function

End Class
