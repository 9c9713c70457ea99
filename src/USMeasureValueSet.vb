Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One US measure conversion: the original unit with its value, the unit to convert to, and the
''' formatted question and answer texts.
''' </summary>
Public Class USMeasureValueSet : Implements ICloneable

#Region "Properties"

    Private _originalUnit As New MeasuresUnit
    Public Property OriginalUnit() As MeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Private _convertedUnit As New MeasuresUnit
    Public Property ConvertedUnit() As MeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

    Private _remainderOptions As USMeasureRemaindersEnumeration
    Public Property RemainderOptions() As USMeasureRemaindersEnumeration
        Get
            Return _remainderOptions
        End Get
        Set(ByVal value As USMeasureRemaindersEnumeration)
            _remainderOptions = value
        End Set
    End Property

    Private _formattedQuestion As String = String.Empty
    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            _formattedQuestion = value
        End Set
    End Property

    Private _formattedSolution As String = String.Empty
    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            _formattedSolution = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The size of each unit in the smallest unit of its kind: inches, ounces of weight, or drops
    ''' of volume (liquid, dry and cooking measures share pt and qt).
    ''' </summary>
    Private Shared Function GetUnitSize(ByVal abbreviation As String) As Decimal
        Select Case abbreviation
            Case "in" : Return 1
            Case "ft" : Return 12
            Case "yd" : Return 36
            Case "rd" : Return 198
            Case "mi" : Return 63360
            Case "oz" : Return 1
            Case "lb" : Return 16
            Case "t" : Return 32000
            Case "drop" : Return 1
            Case "pinch" : Return 6
            Case "ds" : Return 12
            Case "tsp" : Return 96
            Case "tbsp" : Return 288
            Case "fl oz" : Return 576
            Case "gi" : Return 2304
            Case "c" : Return 4608
            Case "pt" : Return 9216
            Case "qt" : Return 18432
            Case "gal" : Return 73728
            Case "pk" : Return 147456
            Case "bu" : Return 589824
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' Converts the original value. A conversion to a larger unit that does not come out whole is
    ''' shown as the whole number with an R remainder in the original unit (Remainders) or as a
    ''' decimal to two places (Decimal Remainders).
    ''' </summary>
    Public Sub CalculateSolution()
        Dim originalSize As Decimal = GetUnitSize(OriginalUnit.Abbreviation)
        Dim convertedSize As Decimal = GetUnitSize(ConvertedUnit.Abbreviation)
        Dim result As Decimal = OriginalUnit.Value * originalSize / convertedSize

        FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(OriginalUnit.Value)) & " " & OriginalUnit.Abbreviation

        If convertedSize > originalSize AndAlso result <> Decimal.Truncate(result) Then
            If RemainderOptions = USMeasureRemaindersEnumeration.DecimalRemainders Then
                result = Math.Round(result, 2, MidpointRounding.AwayFromZero)
            Else
                Dim whole As Decimal = Decimal.Truncate(result)
                Dim remainder As Decimal = MyMath.Utilities.RemoveTrailingZerosInDecimal(OriginalUnit.Value - whole * convertedSize / originalSize)
                FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(whole) & " R " & MyMath.Utilities.NumberToCurrentCultureFormat(remainder)
                ConvertedUnit.Value = result
                Return
            End If
        End If

        ConvertedUnit.Value = result
        FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(result))
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer = OriginalUnit.WriteXml(writer)
            writer = ConvertedUnit.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the two units from the valueSet element's children, in the order WriteXml writes them.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.MoveNext()
            OriginalUnit.ReadXml(iterator)
            iterator.MoveNext()
            ConvertedUnit.ReadXml(iterator)
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As USMeasureValueSet = CType(MemberwiseClone(), USMeasureValueSet)
        copy._originalUnit = CopyUnit(OriginalUnit)
        copy._convertedUnit = CopyUnit(ConvertedUnit)
        Return copy
    End Function

    Private Shared Function CopyUnit(ByVal unit As MeasuresUnit) As MeasuresUnit
        Return New MeasuresUnit With {.Name = unit.Name, .Category = unit.Category, .Abbreviation = unit.Abbreviation,
                                      .Checked = unit.Checked, .Value = unit.Value, .Level = unit.Level}
    End Function

#End Region

End Class
