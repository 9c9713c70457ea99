' Keeps one label name for a graph data item and round-trips it through XML as a "dataItem"
' element whose "name" attribute holds the value. Name starts empty, and a memberwise Clone is
' enough because the only field is an immutable string.
Option Strict On
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

Imports Keyoti.RapidSpell
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.GraphFunctions

Namespace MakeABarGraph
Public Class DataLabel
    Implements ICloneable

#Region "Declarations"
    Private _name As String
#End Region

#Region "New and Finalize"

    Public Sub New()

        _name = String.Empty

    End Sub

#End Region

#Region "Properties"

    Public Property Name() As String
        Get

            Return _name

        End Get
        Set(ByVal value As String)

            _name = value

        End Set
    End Property
#End Region

#Region "Methods"
    Public Function Clone() As Object Implements System.ICloneable.Clone

        'shallow copy

        Dim dl As DataLabel = DirectCast(Me.MemberwiseClone(), DataLabel)

        'Return the DataLabel Object
        Return dl


    End Function

    ''' <summary>
    ''' Writes nothing when writer is Nothing, and returns the same writer in both cases so that
    ''' calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("dataItem")
            writer.WriteAttributeString("name", Name)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            ' Takes the first attribute whatever its name and moves the current navigator onto it;
            ' with no attributes the navigator stays on the element, and Name gets the element's
            ' value.
            iterator.Current.MoveToFirstAttribute()
            Name = iterator.Current.Value
        End If
    End Sub
#End Region

 
End Class
End Namespace
