Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.Xml.XPath

Namespace MyCollections
    ''' <summary>
    ''' A typed collection of value sets, numbers, cells and the like. Clone copies the list and
    ''' clones each element that can be cloned, so a cloned set never shares its elements with the
    ''' original. Dispose disposes each element that can be disposed and empties the list.
    ''' </summary>
    <Serializable()>
    Public Class TCollection(Of T)
        Inherits Collection(Of T)
        Implements ICloneable
        Implements IDisposable

#Region "Methods"

        ''' <summary>
        ''' Deep copy: elements that implement ICloneable are cloned, the others (numbers, strings)
        ''' are copied as they are.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As New TCollection(Of T)
            For Each element As T In Me
                Dim cloneable As ICloneable = TryCast(element, ICloneable)
                If cloneable Is Nothing Then
                    copy.Add(element)
                Else
                    copy.Add(DirectCast(cloneable.Clone(), T))
                End If
            Next
            Return copy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each element As T In Me
                Dim disposable As IDisposable = TryCast(element, IDisposable)
                If disposable IsNot Nothing Then disposable.Dispose()
            Next
            Clear()
        End Sub

        ''' <summary>
        ''' Writes the elements (each an IWriteRead) inside one element named elementName.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter, ByVal elementName As String) As XmlTextWriter
            writer.WriteStartElement(elementName)
            For Each element As T In Me
                DirectCast(element, IWriteRead).WriteXml(writer)
            Next
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Adds one element per child of the element named elementName, which is the current node
        ''' or a child of it. Each is created from typeName, the class name under the root
        ''' namespace ("Money.CurrencyUnit"), and reads itself.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator, ByVal elementName As String, ByVal typeName As String)
            ' Names are compared without namespace: the collection element inherits the document's.
            Dim collectionNode As XPathNavigator = Nothing
            If iterator.Current.LocalName = elementName Then
                collectionNode = iterator.Current.Clone()
            Else
                Dim found As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                While found.MoveNext()
                    If found.Current.LocalName = elementName Then
                        collectionNode = found.Current.Clone()
                        Exit While
                    End If
                End While
                If collectionNode Is Nothing Then Exit Sub
            End If
            Dim elementType As Type = GetType(TCollection(Of T)).Assembly.GetType("ZallaLor.MathResourceStudio6." & typeName, True)
            Dim children As XPathNodeIterator = collectionNode.SelectChildren(XPathNodeType.Element)
            While children.MoveNext()
                Dim element As Object = Activator.CreateInstance(elementType)
                ' The element reads from its own iterator, so it cannot move this loop on.
                Dim elementIterator As XPathNodeIterator = children.Current.Select(".")
                elementIterator.MoveNext()
                DirectCast(element, IWriteRead).ReadXml(elementIterator)
                Add(DirectCast(element, T))
            End While
        End Sub

#End Region
    End Class
End Namespace
