Namespace MetricConversion

    ''' <summary>
    ''' One conversion between a metric unit and a US unit (the pair of a ConversionItem): the value
    ''' to convert, the direction (0 metric to US, 1 US to metric) and the formatted question and
    ''' answer, rounded to two places.
    ''' </summary>
    Public Class MetricConversionValueSet
        Implements ICloneable, IWriteRead

        ''' <summary>
        ''' The amount in the source unit. GenerateNewData only sets whole numbers here, while
        ''' ReadXml can bring back any decimal.
        ''' </summary>
        Public Property ValueConvert As Decimal
        Public Property UnitMetric As String = String.Empty
        Public Property UnitUS As String = String.Empty
        ''' <summary>
        ''' CalculateSolution compares this with ConversionDirectionEnumeration.MetricToUs. Any
        ''' other value makes the US unit the source and the metric unit the target.
        ''' </summary>
        Public Property ConversionDirection As Integer
        ''' <summary>
        ''' Both texts stay empty until CalculateSolution runs. FormattedQuestion carries the source
        ''' unit after the number; FormattedSolution is the bare number, with no unit.
        ''' </summary>
        Public Property FormattedQuestion As String = String.Empty
        Public Property FormattedSolution As String = String.Empty

        ''' <summary>
        ''' The size of a unit in metres, grams or litres; names are matched singular or plural.
        ''' </summary>
        Private Shared Function GetUnitSize(ByVal unitName As String) As Decimal
            ' Names are lowercased and every trailing "s" is removed before matching, so "Meters",
            ' "mL" and "lbs" match. "inches" becomes "inche", which is why that case is listed.
            Select Case unitName.ToLowerInvariant().TrimEnd("s"c)
                Case "kilometer", "kilometre", "km" : Return 1000D
                Case "meter", "metre", "m" : Return 1D
                Case "centimeter", "centimetre", "cm" : Return 0.01D
                Case "millimeter", "millimetre", "mm" : Return 0.001D
                ' US lengths are given in metres, so every length shares one base with the metric
                ' lengths and any length can be divided by any other.
                Case "mile", "mi" : Return 1609.344D
                Case "yard", "yd" : Return 0.9144D
                Case "foot", "feet", "ft" : Return 0.3048D
                Case "inche", "inch", "in" : Return 0.0254D
                ' Masses are in grams and volumes in litres. A size is only comparable with
                ' another of the same kind, and the ton here is 907184.74 g.
                Case "kilogram", "kg" : Return 1000D
                Case "gram", "g" : Return 1D
                Case "milligram", "mg" : Return 0.001D
                Case "pound", "lb" : Return 453.59237D
                Case "ounce", "oz" : Return 28.349523125D
                Case "ton", "t" : Return 907184.74D
                Case "liter", "litre", "l" : Return 1D
                Case "milliliter", "millilitre", "ml" : Return 0.001D
                Case "gallon", "gal" : Return 3.785411784D
                Case "quart", "qt" : Return 0.946352946D
                Case "pint", "pt" : Return 0.473176473D
                Case "cup", "c" : Return 0.2365882365D
                Case "fluid ounce", "fl oz" : Return 0.0295735295625D
            End Select
            ' A name that no case matches counts as size 1, so the factor becomes the other unit's
            ' size or its reciprocal.
            Return 1D
        End Function

        Public Sub CalculateSolution()
            Dim fromUnit As String = If(ConversionDirection = ConversionDirectionEnumeration.MetricToUs, UnitMetric, UnitUS)
            Dim toUnit As String = If(ConversionDirection = ConversionDirectionEnumeration.MetricToUs, UnitUS, UnitMetric)
            ' Goes through the base unit and back. 5 km to mi is 5 × 1000 / 1609.344 = 3.1068…,
            ' which rounds to 3.11. 12 in to cm is 12 × 0.0254 / 0.01 = 30.48. Midpoints round
            ' away from zero, so 2.345 gives 2.35.
            Dim result As Decimal = Math.Round(ValueConvert * GetUnitSize(fromUnit) / GetUnitSize(toUnit), 2, MidpointRounding.AwayFromZero)
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(ValueConvert)) & " " & fromUnit
            FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(MyMath.Utilities.RemoveTrailingZerosInDecimal(result))
        End Sub

        ''' <summary>The units, direction and value are saved; the texts are worked out again on reading.</summary>
        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("unitMetric", UnitMetric)
            writer.WriteAttributeString("unitUS", UnitUS)
            ' Direction and value are written with the invariant culture to match the invariant
            ' parsing in ReadXml, so a file reads back the same under any decimal separator.
            writer.WriteAttributeString("direction", ConversionDirection.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value", ValueConvert.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            UnitMetric = iterator.Current.GetAttribute("unitMetric", String.Empty)
            UnitUS = iterator.Current.GetAttribute("unitUS", String.Empty)
            ' iterator.Current must be the valueSet element. GetAttribute returns an empty string
            ' for a missing attribute, so missing units read as empty, while a missing direction
            ' or value makes Parse throw a FormatException.
            ConversionDirection = Integer.Parse(iterator.Current.GetAttribute("direction", String.Empty), Globalization.CultureInfo.InvariantCulture)
            ValueConvert = Decimal.Parse(iterator.Current.GetAttribute("value", String.Empty), Globalization.CultureInfo.InvariantCulture)
            CalculateSolution()
        End Sub

        ''' <summary>
        ''' A shallow copy is enough because every property is a Decimal, Integer or String, so the
        ''' copy shares nothing that can be changed in place.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class

End Namespace
