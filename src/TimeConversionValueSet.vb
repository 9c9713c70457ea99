Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One time conversion: a value and its unit pair (such as "Minutes to Seconds"), with the
''' formatted question and answer.
''' </summary>
Public Class TimeConversionValueSet
    Implements ICloneable

#Region "Properties"

    Private _originalValue As Decimal
    Public Property OriginalValue() As Decimal
        Get
            Return _originalValue
        End Get
        Set(ByVal value As Decimal)
            _originalValue = value
        End Set
    End Property

    Private _unitPairName As String = String.Empty
    Public Property UnitPairName() As String
        Get
            Return _unitPairName
        End Get
        Set(ByVal value As String)
            _unitPairName = value
        End Set
    End Property

    Private _remainderOptions As TimeConversionRemaindersEnumeration
    Public Property RemainderOptions() As TimeConversionRemaindersEnumeration
        Get
            Return _remainderOptions
        End Get
        Set(ByVal value As TimeConversionRemaindersEnumeration)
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

    ''' <summary>
    ''' The abbreviation of the unit converted to, shown after the answer.
    ''' </summary>
    Public ReadOnly Property ConvertedAbbreviation() As String
        Get
            Return GetAbbreviation(GetUnitName(1))
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The first (0) or second (1) unit named in UnitPairName.
    ''' </summary>
    Private Function GetUnitName(ByVal index As Integer) As String
        Dim parts() As String = UnitPairName.Split(New String() {" to "}, StringSplitOptions.None)
        If parts.Length <> 2 Then Return String.Empty
        Return parts(index)
    End Function

    Private Shared Function GetAbbreviation(ByVal unitName As String) As String
        Select Case unitName
            Case "Seconds" : Return "sec"
            Case "Minutes" : Return "min"
            Case "Hours" : Return "hr"
            Case "Days" : Return "d"
            Case "Weeks" : Return "wk"
            Case "Years" : Return "yr"
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' The unit's length in seconds; a year is 365 days.
    ''' </summary>
    Private Shared Function GetSeconds(ByVal unitName As String) As Decimal
        Select Case unitName
            Case "Minutes" : Return 60
            Case "Hours" : Return 3600
            Case "Days" : Return 86400
            Case "Weeks" : Return 604800
            Case "Years" : Return 31536000
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' How many of the first unit make one of the second (below 1 when converting to a smaller
    ''' unit). Weeks and years convert by 52 weeks a year, as the no remainder rounding does.
    ''' </summary>
    Private Function GetUnitsPerConverted() As Decimal
        Dim first As String = GetUnitName(0)
        Dim second As String = GetUnitName(1)
        If first = "Weeks" AndAlso second = "Years" Then Return 52
        If first = "Years" AndAlso second = "Weeks" Then Return 1D / 52
        Return GetSeconds(second) / GetSeconds(first)
    End Function

    ''' <summary>
    ''' Converts OriginalValue. An answer in a larger unit that is not whole is shown as the whole
    ''' number with an R remainder in the original unit, or as a decimal to two places with
    ''' Decimal Remainders.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim perConverted As Decimal = GetUnitsPerConverted()
        FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(OriginalValue)) & " " & GetAbbreviation(GetUnitName(0))

        If perConverted > 1 Then
            Dim result As Decimal = OriginalValue / perConverted
            Dim whole As Decimal = Decimal.Truncate(result)
            If whole = result Then
                FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(whole)
            ElseIf RemainderOptions = TimeConversionRemaindersEnumeration.DecimalRemainders Then
                FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(Math.Round(result, 2, MidpointRounding.AwayFromZero)))
            Else
                FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(whole) & " R " & MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(OriginalValue - whole * perConverted))
            End If
        Else
            FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(Math.Round(OriginalValue / perConverted, 2, MidpointRounding.AwayFromZero)))
        End If
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("originalValue", OriginalValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("unitPairName", UnitPairName)
            writer.WriteAttributeString("remainderOptions", CInt(RemainderOptions).ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator's current node is the valueSet element. The solution is worked out again from
    ''' what was read.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing AndAlso iterator.Current.MoveToFirstAttribute() Then
            Do
                Select Case iterator.Current.Name
                    Case "originalValue" : OriginalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                    Case "unitPairName" : UnitPairName = iterator.Current.Value
                    Case "remainderOptions" : RemainderOptions = CType(CInt(iterator.Current.Value), TimeConversionRemaindersEnumeration)
                End Select
            Loop While iterator.Current.MoveToNextAttribute()
            iterator.Current.MoveToParent()
            CalculateSolution()
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

End Class
