Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry
    ''' <summary>
    ''' One rectangle to measure: its sides in inches, drawn at that size (the page counts in
    ''' hundredths of an inch), and the measures, perimeter and area the key shows. Only the sides and
    ''' the two result switches are saved; the rest is worked out from them.
    ''' </summary>
    Public Class MeasuringRectanglesValueSet
        Implements ICloneable, IWriteRead

        ''' <summary>
        ''' The width in inches.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property BaseWidth As Decimal

        ''' <summary>
        ''' The height in inches.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property BaseHeight As Decimal

        ''' <summary>
        ''' Whether the perimeter is asked.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Perimeter As Boolean

        ''' <summary>
        ''' Whether the area is asked.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Area As Boolean

        ''' <summary>
        ''' The drawn size in hundredths of an inch.
        ''' </summary>
        Public Property Width As Integer
        Public Property Height As Integer

        Public Property SolutionWidth As New Fraction
        Public Property SolutionHeight As New Fraction
        Public Property SolutionPerimeter As New Fraction
        Public Property SolutionArea As New Fraction

        ''' <summary>
        ''' Sets the drawn size and the two measures from BaseWidth and BaseHeight.
        ''' </summary>
        Public Sub SetDimensions()
            Width = CInt(BaseWidth * 100)
            Height = CInt(BaseHeight * 100)
            SolutionWidth = AsMixedNumber(BaseWidth)
            SolutionHeight = AsMixedNumber(BaseHeight)
        End Sub

        Public Sub CalculatePerimeterArea()
            SolutionPerimeter = AsMixedNumber(2 * (BaseWidth + BaseHeight))
            SolutionArea = AsMixedNumber(BaseWidth * BaseHeight)
        End Sub

        ''' <summary>
        ''' 2.25 gives 2 1/4, 3.375 gives 3 3/8.
        ''' </summary>
        Private Shared Function AsMixedNumber(value As Decimal) As Fraction
            Dim result As New Fraction(value)
            result.Normalize(True)
            Return result
        End Function

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
            writer.WriteStartElement("ValueSet")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' The iterator must be on the ValueSet element; the measures are worked out again.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                SetDimensions()
                CalculatePerimeterArea()
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class
End Namespace
