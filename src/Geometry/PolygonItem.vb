' Holds one polygon setting (a name, an active flag and a side count) and moves it to and from XML
' as a polygon element with name, active and sides attributes. ReadXml reads the attributes by
' position, not by name. It therefore depends on them arriving in the order WriteXml writes them.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Geometry
Public Class PolygonItem
    Implements ICloneable

#Region "Properties"

    Private _name As String = String.Empty
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Private _sides As Integer
    Public Property Sides() As Integer
        Get
            Return _sides
        End Get
        Set(ByVal value As Integer)
            _sides = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("polygon")
            writer.WriteAttributeString("name", Name)
            ' CStr on a Boolean writes True or False, which CBool in ReadXml turns back into the
            ' same value.
            writer.WriteAttributeString("active", CStr(Active))
            writer.WriteAttributeString("sides", Sides.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        ' The writer is returned so calls can be chained. A Nothing writer writes nothing and is
        ' returned as it is.
        Return writer

    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Active = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' Sides goes through an invariant-culture parser, which matches the invariant ToString
            ' used when writing.
            Sides = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

        ' A shallow copy is enough because every field is a String, Boolean or Integer.
        Dim polygonItem As PolygonItem = DirectCast(MemberwiseClone, PolygonItem)

        Return polygonItem

    End Function

#End Region

End Class
End Namespace
