''' <summary>
''' ValueSet class for scientific notation exercises
''' </summary>
Public Class ScientificNotationValueSet
    Implements ICloneable


#Region "Fields"
    ' Task property
    Private _task As ScientificNotationTaskEnumeration
    ''' <summary>
    ''' Decides which side of the equation is the answer. The exercise reads it for layout,
    ''' coloring, drawing and solution text.
    ''' </summary>
    Public Property Task() As ScientificNotationTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As ScientificNotationTaskEnumeration)
            _task = value
        End Set
    End Property

    ' item properties
    Private _number As Decimal
    ''' <summary>
    ''' The only value written to and read from XML. NumberFormatted, Coefficient and Exponent are
    ''' derived from it by CalculateSolution.
    ''' </summary>
    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property

    Private _numberFormatted As String
    Public Property NumberFormatted() As String
        Get
            Return _numberFormatted
        End Get
        Set(ByVal value As String)
            _numberFormatted = value
        End Set
    End Property

    Private _exponent As String
    Public Property Exponent() As String
        Get
            Return _exponent
        End Get
        Set(ByVal value As String)
            _exponent = value
        End Set
    End Property

    Private _coefficient As String
    Public Property Coefficient() As String
        Get
            Return _coefficient
        End Get
        Set(ByVal value As String)
            _coefficient = value
        End Set
    End Property

    Private _decimalPlaces As Integer
    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property
#End Region

#Region "Constructors"
    Sub New()

    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Derives the display strings from Number. For example, 1500 in E15 format gives
    ''' "1.500000000000000E+003": the text before "E" becomes the coefficient, and "003" after the
    ''' sign becomes exponent 3. For 0.00042 there is no "+", so the last "-" marks the sign and the
    ''' exponent becomes the subtraction symbol followed by 4.
    ''' </summary>
    Public Sub CalculateSolution()
        ' Format the number in the current culture
        NumberFormatted = MyMath.Utilities.NumberToCurrentCultureFormat(_number)
        ' adjust display number
        NumberFormatted = MyMath.Utilities.RemoveTrailingDecimalZerosInString(NumberFormatted)

        ' Separate the exponent from the leading coefficient using a common format
        Dim temp As String = _number.ToString("E15", Globalization.CultureInfo.CurrentCulture)

        ' Get index of "E" in string
        Dim indexOfE As Integer = temp.IndexOf("E"c)
        ' Get index of positive or negative sign in string
        Dim indexOfSign As Integer
        Dim neg As Boolean
        ' A "+" can only appear after the E, so its presence means a non-negative exponent. A
        ' leading minus on a negative number stays in the coefficient because LastIndexOf picks
        ' the exponent's minus.
        If temp.IndexOf("+"c) > 0 Then
            indexOfSign = temp.IndexOf("+"c)
        Else
            indexOfSign = temp.LastIndexOf("-"c)
            neg = True
        End If
        ' Get substrings
        Dim coef As String = temp.Substring(0, indexOfE)
        Dim exp As String = temp.Substring(indexOfSign + 1)
        ' Make sure the coefficient is the smallest round number
        coef = MyMath.Utilities.StripTrailingDecimalZeros(coef)

        ' Parse the coefficient
        Dim val As Decimal = Decimal.Parse(coef, Globalization.CultureInfo.CurrentCulture)
        Me.Coefficient = MyMath.Utilities.NumberToCurrentCultureFormat(val)
        ' Remove leading zeros from the exponent

        If neg Then
            ' CDec drops the exponent's leading zeros, turning "004" into 4, before the value is
            ' turned back into text.
            Me.Exponent = My.Resources.SymbolSubtraction & CDec(exp)
        Else
            Me.Exponent = CDec(exp)

        End If

    End Sub

#End Region

#Region "File Handling"

    ''' <summary>
    ''' Stores only Number, written with the invariant culture so files read back the same under any
    ''' culture. The writer is returned for chaining, and a null writer is returned without any
    ''' writing.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("number", Me.Number.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function


    ''' <summary>
    ''' Takes the first attribute of the current node as the number, which matches the single
    ''' attribute WriteXml writes. The derived strings are not refreshed, so CalculateSolution must
    ''' be called after reading.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

        End If
    End Sub
#End Region

    ''' <summary>
    ''' A shallow copy is enough here: every field is a value type, an enum or an immutable string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
