Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry
    ''' <summary>
    ''' One rectangle to measure: its sides in inches, drawn at that size (the page counts in
    ''' hundredths of an inch), and the measures, perimeter and area the key shows. Only the sides and
    ''' the two result switches are saved; the rest is worked out from them.
    ''' </summary>
    Public Class MeasuringRectanglesValueSet
        Inherits GeneralValueSet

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

        ''' <summary>
        ''' The measures are worked out again from what is read.
        ''' </summary>
        Public Overrides Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                MyBase.ReadXml(iterator)
                SetDimensions()
                CalculatePerimeterArea()
            End If
        End Sub

    End Class
End Namespace
