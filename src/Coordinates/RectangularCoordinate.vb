Imports System.Xml
Imports System.Xml.XPath

Namespace Coordinates
    ''' <summary>
    ''' One labelled point of a four-quadrant coordinate grid, with the "(x, y)" text that its
    ''' answer cell shows.
    ''' </summary>
    Public Class RectangularCoordinate
        Implements ICloneable

        Public Property CoordinateX As Integer
        Public Property CoordinateY As Integer
        Public Property Label As String = String.Empty
        Public Property Solution As String = String.Empty

        ''' <summary>
        ''' Sets the text of the answer cell, in the same "(x, y)" form the table measures.
        ''' </summary>
        Public Sub CalculateSolution()
            Me.Solution = "(" + Me.CoordinateX.ToString + ", " + Me.CoordinateY.ToString + ")"
        End Sub

        ''' <summary>
        ''' Writes X and Y as a coordinate element; ReadXml reads them back in this order.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("coordinate")
                writer.WriteAttributeString("coordinateX", CStr(Me.CoordinateX))
                writer.WriteAttributeString("coordinateY", CStr(Me.CoordinateY))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Me.CoordinateX = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.CoordinateY = CInt(iterator.Current.Value)
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

    End Class
End Namespace
