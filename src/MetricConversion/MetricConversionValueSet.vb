Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace MetricConversion

''' <summary>
''' One conversion between a metric unit and a US (or imperial) unit: the value to convert, the
''' direction, and the number of metric units in one US unit. The answer is rounded to
''' DecimalPlaces places.
''' </summary>
Public Class MetricConversionValueSet
    Implements ICloneable

    Public Property UnitMetric As String = String.Empty
    Public Property UnitUS As String = String.Empty
    Public Property ConversionDirection As ConversionDirectionEnumeration
    Public Property ValueConvert As Decimal
    ''' <summary>Metric units in one US unit: 2.54 for cm and in.</summary>
    Public Property Factor As Decimal
    Public Property DecimalPlaces As Integer = 2
    Public Property Solution As Decimal
    Public Property FormattedQuestion As String = String.Empty
    Public Property FormattedSolution As String = String.Empty

    ''' <summary>
    ''' 5 km to miles (factor 1.609344) gives 3.11; 5 in to centimetres gives 12.70. The question
    ''' shows the value with the unit it starts from.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim fromUnit As String
        If ConversionDirection = ConversionDirectionEnumeration.MetricToUs Then
            Solution = Math.Round(ValueConvert / Factor, DecimalPlaces, MidpointRounding.AwayFromZero)
            fromUnit = UnitMetric
        Else
            Solution = Math.Round(ValueConvert * Factor, DecimalPlaces, MidpointRounding.AwayFromZero)
            fromUnit = UnitUS
        End If
        FormattedQuestion = MyMath.Utilities.RemoveTrailingDecimalZerosInString(ValueConvert.ToString("N2", CultureInfo.CurrentCulture)) & " " & fromUnit
        FormattedSolution = Solution.ToString("N" & DecimalPlaces.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("unitMetric", UnitMetric)
            writer.WriteAttributeString("unitUS", UnitUS)
            writer.WriteAttributeString("direction", CInt(ConversionDirection).ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value", ValueConvert.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("factor", Factor.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        UnitMetric = iterator.Current.GetAttribute("unitMetric", String.Empty)
        UnitUS = iterator.Current.GetAttribute("unitUS", String.Empty)
        ConversionDirection = CType(Integer.Parse(iterator.Current.GetAttribute("direction", String.Empty), CultureInfo.InvariantCulture), ConversionDirectionEnumeration)
        ValueConvert = Decimal.Parse(iterator.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture)
        Factor = Decimal.Parse(iterator.Current.GetAttribute("factor", String.Empty), CultureInfo.InvariantCulture)
        DecimalPlaces = Integer.Parse(iterator.Current.GetAttribute("decimalPlaces", String.Empty), CultureInfo.InvariantCulture)
        CalculateSolution()
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class

End Namespace
