' Holds the rows of one conversion table and turns each ratio into its display strings.
' RatioConversionsValueSet groups the RatioValue rows of one exercise and passes CalculateSolution
' and HideValues down to each row. RatioValue derives index, ratio, fraction, decimal and percent
' text from its Fraction and records which of the four value columns is shown. The XML nests
' valueSet, ratioValuesCollection and one ratioValues element per row, storing the text and hidden
' flags but not the Fraction. The reading code walks that nesting in the same order.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Fractions
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml.XPath
Imports System.Xml
Imports System.Globalization

Namespace RatioPercent

    Public Class RatioConversionsValueSet
        Implements ICloneable

#Region "Properties"

        Public ReadOnly Property RatioValues As New TCollection(Of RatioValue)

#End Region
#Region "Public Methods"

        ''' <summary>
        ''' Rows are lettered by position, so the labels follow the current order of RatioValues.
        ''' Row i receives GetLetterForNumber(i + 1), lowercased, with a period appended.
        ''' </summary>
        Public Sub CalculateSolution(ratioAs As RatioConversionsRatioAsEnumeration)
            For i As Integer = 0 To RatioValues.Count - 1
                RatioValues(i).CalculateConversions(i + 1, ratioAs)
            Next
        End Sub

        Public Sub HideValues(displayedValues As RatioConversionsDisplayedValuesEnumeration)
            For Each currentValue As RatioValue In RatioValues
                currentValue.HideValues(displayedValues)
            Next
        End Sub
#End Region
#Region "XML"

        Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then

                writer.WriteStartElement("valueSet")
                writer.WriteStartElement("ratioValuesCollection")
                For Each currentValue As RatioValue In RatioValues
                    writer = currentValue.WriteXml(writer)
                Next
                writer.WriteEndElement() 'ratioValuesCollection
                writer.WriteEndElement() 'valueSet
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Receives an iterator over the valueSet element's children and works from Current before
        ''' any MoveNext, taking that node's element children. It then steps to the first one, the
        ''' ratioValuesCollection, and reads one RatioValue per ratioValues child. Rows are appended
        ''' to the existing collection.
        ''' </summary>
        Public Sub ReadXml(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                iterator.MoveNext()
                Dim iterator1 As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                Dim newValue As RatioValue
                If iterator1.Count > 0 Then
                    While iterator1.MoveNext()
                        newValue = New RatioValue
                        newValue.ReadXml(iterator1.Current.SelectChildren(XPathNodeType.Element))
                        RatioValues.Add(newValue)
                    End While
                End If
            End If
        End Sub

#End Region
#Region "Cloning"

        ''' <summary>
        ''' The clone gets its own collection and its own RatioValue objects, so changes to the
        ''' clone leave the original untouched.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Rows are copied in their existing order, so the index letters stay correct in the
            ' clone.
            Dim valueSet As New RatioConversionsValueSet
            For Each currentValue As RatioValue In RatioValues
                valueSet.RatioValues.Add(currentValue.Copy())
            Next
            Return valueSet
        End Function

#End Region
    End Class

    ''' <summary>
    ''' One row of a conversion table. CalculateConversions and HideValues fill the five strings and
    ''' four hidden flags, and only these nine values are written to XML.
    ''' </summary>
    Public Class RatioValue

        ''' <summary>
        ''' Numerator is the ratio's first term and Denominator its second. ReadXml does not set it,
        ''' so rows loaded from a file carry only their text and flags.
        ''' </summary>
        Public Property Fraction As Fraction

        Public Property IndexValue As String
        Public Property RatioValue As String
        Public Property PercentValue As String
        Public Property DecimalValue As String
        Public Property FractionValue As String

        Public Property RatioHidden As Boolean
        Public Property PercentHidden As Boolean
        Public Property DecimalHidden As Boolean
        Public Property FractionHidden As Boolean

        ''' <summary>
        ''' A copy of this row with the same Fraction object.
        ''' </summary>
        Public Function Copy() As RatioValue
            Return CType(MemberwiseClone(), RatioValue)
        End Function

        ''' <summary>
        ''' Builds every text form from Fraction. For 3:5 as PartToWhole the fraction is 3/8 and the
        ''' decimal 0.375; as PartToPart they are 3/5 and 0.6. RatioValue is always the two terms
        ''' joined by a colon.
        ''' </summary>
        Public Sub CalculateConversions(index As Integer, ratioAs As RatioConversionsRatioAsEnumeration)
            IndexValue = MyMath.Utilities.GetLetterForNumber(index).ToLower(CultureInfo.CurrentCulture) & "."
            Dim decimalFraction As Decimal
            If ratioAs = RatioConversionsRatioAsEnumeration.PartToWhole Then
                ' Here + binds tighter than &, so the terms are summed before being joined, giving
                ' 3/8 for 3:5.
                FractionValue = Me.Fraction.Numerator & "/" & Me.Fraction.Denominator + Me.Fraction.Numerator
                ' The / operator divides as floating point here, and the quotient is then
                ' converted to Decimal.
                decimalFraction = CType(Me.Fraction.Numerator / (Me.Fraction.Denominator + Me.Fraction.Numerator), Decimal)
            Else
                FractionValue = Me.Fraction.Numerator & "/" & Me.Fraction.Denominator
                decimalFraction = CType(Me.Fraction.Numerator / Me.Fraction.Denominator, Decimal)
            End If

            RatioValue = Me.Fraction.Numerator & ":" & Me.Fraction.Denominator
            DecimalValue = CStr(Decimal.Round(decimalFraction, 3))


            ' The percent is built from the already rounded decimal, so it has at most one decimal
            ' place and agrees with DecimalValue: 0.375 gives 37.5 and 0.667 gives 66.7.
            Dim percent As Decimal = Decimal.Round(decimalFraction, 3) * 100
            Dim toTest As Integer = Decimal.ToInt32(percent)
            ' Whole percents print without decimals: 25.0 truncates to 25 with no remainder and
            ' prints as 25 with the percent symbol. For 37.5, dividing by 37 leaves 0.5, so it
            ' prints rounded to one place.
            If percent Mod toTest > 0 Then
                PercentValue = Decimal.Round(percent, 1) & My.Resources.SymbolPercent
            Else
                PercentValue = toTest & My.Resources.SymbolPercent
            End If
        End Sub

        ''' <summary>
        ''' Hides all four value columns, then reveals the one displayedValues names; IndexValue is
        ''' never hidden. Mixed picks the column per row through GetRandomInteger(0, 4), with cases
        ''' 0 to 3 mapping to percent, decimal, fraction and ratio.
        ''' </summary>
        Public Sub HideValues(displayedValues As RatioConversionsDisplayedValuesEnumeration)
            PercentHidden = True
            DecimalHidden = True
            FractionHidden = True
            RatioHidden = True

            Select Case displayedValues
                Case RatioConversionsDisplayedValuesEnumeration.Percent
                    PercentHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Decimals
                    DecimalHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Fraction
                    FractionHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Ratio
                    RatioHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Mixed
                    Select Case MyMath.Utilities.GetRandomInteger(0, 4)
                        Case 0 : PercentHidden = False
                        Case 1 : DecimalHidden = False
                        Case 2 : FractionHidden = False
                        Case 3 : RatioHidden = False
                    End Select
            End Select
        End Sub

#Region "XML"

        ''' <summary>
        ''' Writes one ratioValues element whose attributes follow a fixed order that ReadXml relies
        ''' on. The flags are stored as Boolean text through CStr.
        ''' </summary>
        Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then

                writer.WriteStartElement("ratioValues")
                writer.WriteAttributeString("decimalHidden", CStr(_decimalHidden))
                writer.WriteAttributeString("decimalValue", _decimalValue)
                writer.WriteAttributeString("fractionHidden", CStr(_fractionHidden))
                writer.WriteAttributeString("fractionValue", _fractionValue)
                writer.WriteAttributeString("indexValue", _indexValue)
                writer.WriteAttributeString("percentHidden", CStr(_percentHidden))
                writer.WriteAttributeString("percentValue", _percentValue)
                writer.WriteAttributeString("ratioHidden", CStr(_ratioHidden))
                writer.WriteAttributeString("ratioValue", _ratioValue)
                writer.WriteEndElement() 'ratioValues
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Reads attributes by position, not by name, so they must appear in the order WriteXml
        ''' writes them. Current is used as the ratioValues element itself, and the flags are
        ''' converted back from their Boolean text.
        ''' </summary>
        Public Sub ReadXml(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then

                iterator.Current.MoveToFirstAttribute()
                _decimalHidden = CType(iterator.Current.Value, Boolean)
                iterator.Current.MoveToNextAttribute()
                _decimalValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                _fractionHidden = CType(iterator.Current.Value, Boolean)
                iterator.Current.MoveToNextAttribute()
                _fractionValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                _indexValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                _percentHidden = CType(iterator.Current.Value, Boolean)
                iterator.Current.MoveToNextAttribute()
                _percentValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                _ratioHidden = CType(iterator.Current.Value, Boolean)
                iterator.Current.MoveToNextAttribute()
                _ratioValue = iterator.Current.Value
            End If
        End Sub

#End Region
    End Class

End Namespace
