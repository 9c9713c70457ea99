Imports System.Xml

Namespace Geometry.Pythagorean
    ''' <summary>
    ''' One right triangle: its two legs, the side the student finds and the unit. Saved and loaded
    ''' as properties under the "General" group.
    ''' </summary>
    Public Class PythagoreanTheoremValueSet
        Implements ICloneable, IWriteRead

        ''' <summary>
        ''' Where the right angle stands: bottom left (RightTriangle) or bottom right.
        ''' </summary>
        Public Enum PythagoreanShapeTypes
            RightTriangle
            RightTriangleFlip
        End Enum

        ''' <summary>
        ''' The side left for the student to find.
        ''' </summary>
        Public Enum PythagoreanMissingSides
            Base
            Height
            Hypotenuse
        End Enum

        <ComponentModel.Browsable(True)>
        Public Property ShapeType As PythagoreanShapeTypes

        ''' <summary>
        ''' The horizontal leg.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Base As Integer

        ''' <summary>
        ''' The vertical leg.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Height As Integer

        <ComponentModel.Browsable(True)>
        Public Property MissingSide As PythagoreanMissingSides

        <ComponentModel.Browsable(True)>
        Public Property MeasurementUnit As String = String.Empty

        ''' <summary>
        ''' The side opposite the right angle, from the two legs.
        ''' </summary>
        Public ReadOnly Property Hypotenuse As Decimal
            Get
                Return CDec(Math.Sqrt(CDbl(Base) * Base + CDbl(Height) * Height))
            End Get
        End Property

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
            writer.WriteStartElement("ValueSet")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' The iterator must be on the ValueSet element.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class
End Namespace
