Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' The expanded or collapsed state of each row of an element's property grid, as a tree that
''' mirrors the grid's rows. MyPropertyGridCollection saves and applies it; the element writes it
''' with its own XML.
''' </summary>
Public Class PropertyExpansion
    Implements ICloneable, IDisposable

    Private Const XmlNamespace As String = "http://www.zallalor.com"
    Private Const ItemElementName As String = "PropertyExpansionItem"

#Region "Properties"
    Private _children As New List(Of PropertyExpansionItem)
    ''' <summary>The states of the top-level rows, in grid order.</summary>
    Public ReadOnly Property Children As List(Of PropertyExpansionItem)
        Get
            Return _children
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Writes an element named elementName holding one nested element per row.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter, ByVal elementName As String) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(elementName, XmlNamespace)
        WriteItems(writer, Me.Children)
        writer.WriteEndElement()
        Return writer
    End Function

    Private Shared Sub WriteItems(ByVal writer As XmlTextWriter, ByVal items As List(Of PropertyExpansionItem))
        For Each item As PropertyExpansionItem In items
            writer.WriteStartElement(ItemElementName, XmlNamespace)
            writer.WriteAttributeString("DisplayName", item.DisplayName)
            writer.WriteAttributeString("Expanded", XmlConvert.ToString(item.Expanded))
            WriteItems(writer, item.Children)
            writer.WriteEndElement()
        Next
    End Sub

    ''' <summary>
    ''' Reads the PropertyExpansion element under the iterator's current node. Without one the
    ''' stored state stays as it is.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Throw New ArgumentNullException("iterator")
        Dim expansionNodes As XPathNodeIterator = iterator.Current.SelectChildren("PropertyExpansion", XmlNamespace)
        If Not expansionNodes.MoveNext() Then Return
        Me.Children.Clear()
        ReadItems(expansionNodes.Current, Me.Children)
    End Sub

    Private Shared Sub ReadItems(ByVal parent As XPathNavigator, ByVal items As List(Of PropertyExpansionItem))
        Dim itemNodes As XPathNodeIterator = parent.SelectChildren(ItemElementName, XmlNamespace)
        While itemNodes.MoveNext()
            Dim item As New PropertyExpansionItem
            item.DisplayName = itemNodes.Current.GetAttribute("DisplayName", String.Empty)
            item.Expanded = XmlConvert.ToBoolean(itemNodes.Current.GetAttribute("Expanded", String.Empty))
            ReadItems(itemNodes.Current, item.Children)
            items.Add(item)
        End While
    End Sub

    ''' <summary>A deep copy, so the copy's rows can change without touching these.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cloned As New PropertyExpansion
        cloned.Children.AddRange(Me.Children.Select(Function(item) DirectCast(item.Clone(), PropertyExpansionItem)))
        Return cloned
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Children.Clear()
    End Sub
#End Region

End Class
