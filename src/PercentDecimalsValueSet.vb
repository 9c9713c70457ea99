Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Fractions

''' <summary>
''' Holds one exercise's percent, its decimal equivalent, the conversion direction and the rounding
''' for the decimal answer.
''' </summary>
Public Class PercentDecimalsValueSet
    Implements ICloneable

    ''' <summary>
    ''' Derived from Percent by CalculateSolution. It is not updated when Percent is set.
    ''' </summary>
    Public Property DecimalValue As Decimal
    Public Property Percent As Fractions.Fraction
    Public Property PercentToDecimal As Boolean
    ''' <summary>
    ''' Used as Decimal.Round's digit count, which accepts only 0 to 28.
    ''' </summary>
    Public Property MaxDecimalPlaces As Integer

    '
    ' Answer calculation and printing
    '

    Public Sub CalculateSolution()
        ' Scales the percent down by 100, e.g. 53 becomes 0.53.
        DecimalValue = Percent.ToDecimal * 0.01
    End Sub
    Public Function AcquireFormattedSolution() As String
        ' Answer line width

        'Percent has 2 hundredths places.
        Dim answerLineWidth As Integer = MaxDecimalPlaces + 2

        If PercentToDecimal Then
            'provide a decimal answer (e.g. 53% = 0.53)
            Return AcquireDecimalSolution()
        Else
            'provide a fraction answer

            'Percent values will already be in reduced form 
            '   (they will be keyed into the form already reduced
            Return Me.Percent.ToString & "%"

        End If
    End Function
    Public Function AcquireDecimalSolution() As String
        ' Decimal.Round rounds midpoints to even, e.g. 0.125 with 2 places gives 0.12 and 0.135
        ' gives 0.14.
        Dim d As Decimal = Decimal.Round(DecimalValue, MaxDecimalPlaces)
        Return MyMath.Utilities.NumberToCurrentCultureFormat(d)
    End Function
    


    '
    ' Serialization
    '

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        '   '  Ensure there is something to write to  '   '
        If writer Is Nothing Then Return Nothing

        '   '  Write stuff specific to PercentDecimals class   '   '
        writer.WriteStartElement("valueSet")
        ' CStr writes "True" or "False", which CBool reads back in ReadXml.
        writer.WriteAttributeString("percentToDecimal", CStr(Me.PercentToDecimal))
        ' Invariant culture keeps the decimal separator independent of the machine. ReadXml parses
        ' it the same way.
        writer.WriteAttributeString("decimalValue", CStr(Me.DecimalValue.ToString(CultureInfo.InvariantCulture)))
        writer.WriteAttributeString("maxDecimalPlaces", CStr(Me.MaxDecimalPlaces))

        '   '  Let fraction objects write themselves out  '   '
        writer = Me.Percent.WriteXml(writer)
        ' Closing after the fraction makes the fraction element a child of valueSet. ReadXml
        ' depends on that.
        writer.WriteEndElement()

        Return writer

    End Function
    ''' <summary>
    ''' Reads the value set's attributes and its fraction.
    ''' </summary>
    ''' <param name="iterator">An XPathNodeIterator positioned on the "valueSet" node.</param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        ' A Nothing iterator leaves every property unchanged.
        If iterator Is Nothing Then Exit Sub

        'move to valueSet
        iterator.Current.MoveToFirstAttribute()
        ' Attributes are read by position, not name, so they must stay in the order WriteXml
        ' writes them.
        Me.PercentToDecimal = CBool(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Me.DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Me.MaxDecimalPlaces = CInt(iterator.Current.Value)

        ' Returns the navigator from the attributes to the valueSet element so its children can be
        ' selected.
        iterator.Current.MoveToParent()

        'move to fraction
        Dim iterator2 As XPathNodeIterator

        ' The first element child is taken as the fraction. Its first three attributes are read as
        ' cardinal, numerator and denominator.
        iterator2 = iterator.Current.SelectChildren(XPathNodeType.Element)
        iterator2.MoveNext()
        iterator2.Current.MoveToFirstAttribute()
        Dim cardinal As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
        iterator2.Current.MoveToNextAttribute()
        Dim numerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)
        iterator2.Current.MoveToNextAttribute()
        Dim denominator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator2.Current.Value)


        ' The constructor takes numerator, denominator and cardinal, which is not the order they
        ' were read.
        Me.Percent = New Fraction(numerator, denominator, cardinal)


    End Sub


    ''' <summary>
    ''' Implementation of IClonable.Clone
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' While this operation does not carry forward other newer settings that might have been changed 
    ''' since object creation, this should suffice for the current operations.
    ''' </remarks>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newCopy As PercentDecimalsValueSet

        ' Members are copied as-is, so Percent is the same Fraction instance in both copies.
        newCopy = DirectCast(Me.MemberwiseClone, PercentDecimalsValueSet)

        Return newCopy
    End Function


End Class
