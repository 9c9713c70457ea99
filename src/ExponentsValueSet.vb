' Holds one exponent exercise and works out its answer as text: a whole number, or a numerator
' over a denominator when the exponent is negative. CalculateSolution reads Base, Exponent and
' EncloseNegativeValues and overwrites all three answer strings, so it must run again after any
' input changes. WriteXml and ReadXml keep only base and exponent, so a loaded set needs
' CalculateSolution before its answer is filled.
Option Explicit On
Option Infer Off

Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.MyMath
Public Class ExponentsValueSet
    Implements ICloneable

    Private _base As Integer
    Property Base() As Integer
        Get
            Return _base
        End Get
        Set(ByVal value As Integer)
            _base = value
        End Set
    End Property

    Private _exponent As Integer
    Property Exponent() As Integer
        Get
            Return _exponent
        End Get
        Set(ByVal value As Integer)
            _exponent = value
        End Set
    End Property

    Private _numerator As String = String.Empty
    Property Numerator() As String
        Get
            Return _numerator
        End Get
        Set(ByVal value As String)
            _numerator = value
        End Set
    End Property

    Private _denominator As String = String.Empty
    Property Denominator() As String
        Get
            Return _denominator
        End Get
        Set(ByVal value As String)
            _denominator = value
        End Set
    End Property

    Private _wholeNumber As String = String.Empty
    Property WholeNumber() As String
        Get
            Return _wholeNumber
        End Get
        Set(ByVal value As String)
            _wholeNumber = value
        End Set
    End Property

    Private _encloseNegativeValues As Boolean
    Property EncloseNegativeValues() As Boolean
        Get
            Return _encloseNegativeValues
        End Get
        Set(ByVal value As Boolean)
            _encloseNegativeValues = value
        End Set
    End Property

    ''' <summary>
    ''' Zero in Numerator and Denominator marks an answer with no fraction part; the Integer
    ''' literals become the strings "1" and "0" by implicit conversion.
    ''' </summary>
    Public Sub CalculateSolution()
        If Exponent = 0 Then
            'x^0 = 1
            Me.WholeNumber = 1
            Me.Numerator = 0
            Me.Denominator = 0
        Else
            Dim value As Double
            ' A negative exponent gives a unit fraction over base^|exponent|, e.g. base 2,
            ' exponent -3 gives Denominator "8", Numerator "1" and WholeNumber "0".
            If Exponent < 0 Then
                If Base < 0 Then
                    ' Enclosed negatives read as (-3)^2, so the sign follows the exponent's parity
                    ' as reported by Utilities.IsEven; unenclosed they read as -(3^2), so the
                    ' result is always negated, giving -9 rather than 9.
                    If EncloseNegativeValues Then
                        If Utilities.IsEven(Exponent) Then
                            value = System.Math.Pow(Math.Abs(Base), Math.Abs(Exponent))
                        Else
                            value = -1 * System.Math.Pow(Math.Abs(Base), Math.Abs(Exponent))
                        End If
                    Else
                        value = -1 * System.Math.Pow(Math.Abs(Base), Math.Abs(Exponent))
                    End If
                Else
                    value = System.Math.Pow(Base, Math.Abs(Exponent))
                End If
                Me.Denominator = value
                'If value is 1 then answer is only 1 and question and answer are identical
                If Me.Denominator = CStr(1) Then
                    Me.WholeNumber = 1
                    Me.Denominator = 0
                    Me.Numerator = 0
                Else
                    Me.WholeNumber = 0
                    Me.Numerator = 1
                End If
            Else
                If Base < 0 Then
                    If EncloseNegativeValues Then
                        If Utilities.IsEven(Exponent) Then
                            value = System.Math.Pow(Math.Abs(Base), Math.Abs(Exponent))
                        Else
                            value = -1 * System.Math.Pow(Math.Abs(Base), Math.Abs(Exponent))
                        End If
                    Else
                        value = -1 * System.Math.Pow(Math.Abs(Base), Math.Abs(Exponent))
                    End If
                Else
                    value = System.Math.Pow(Base, Exponent)
                End If
                ' Only this path formats with "n0", so digit grouping follows the current culture,
                ' e.g. 2^10 becomes "1,024" under a comma-grouping culture; the denominator above
                ' is converted without grouping.
                Me.WholeNumber = value.ToString("n0", CultureInfo.CurrentCulture)
                Me.Denominator = 0
                Me.Numerator = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one valueSet element with base and exponent in invariant culture; a null writer is
    ''' returned without writing anything.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            'value set data
            writer.WriteAttributeString("base", Base.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("exponent", Exponent.ToString(CultureInfo.InvariantCulture))
            'end valueSet
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are taken by position, not by name, so this relies on base being written
            ' before exponent, as WriteXml does, and on the iterator already standing on the
            ' valueSet element.
            iterator.Current.MoveToFirstAttribute()
            Base = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Exponent = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone gives an independent copy here because every field is an Integer, a Boolean
    ''' or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'shallow copy
        Return Me.MemberwiseClone()
    End Function

End Class
