' Holds a list of items, each pairing a string value with a Boolean answer, and saves it to and
' loads it from XML. WriteXml emits a valueSet element with one item element per entry, and
' ReadXml rebuilds the list from that element's children. Clone makes a deep copy of the items,
' and Dispose releases the collection once.
Imports System.XML
Imports System.XML.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Puzzles
    Public Class AcrossDownsValueSet
        Implements ICloneable, IDisposable
        Private _items As New TCollection(Of AcrossDownItem)()
        Public ReadOnly Property Items() As TCollection(Of AcrossDownItem)
            Get
                Return _items
            End Get
        End Property

        Public Sub AddItems(ByVal items As TCollection(Of AcrossDownItem))
            ' This replaces the collection rather than appending to it, so the set then shares the
            ' caller's collection and disposing the set disposes that collection too.
            Me._items = items
        End Sub

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' A null writer yields Nothing, so a caller chaining on the result must check for it.
            If writer Is Nothing Then Return Nothing

            writer.WriteStartElement("valueSet")
            For Each item As AcrossDownItem In Me.Items
                writer.WriteStartElement("item")
                writer.WriteAttributeString("value", item.StringValue)
                writer.WriteAttributeString("answer", item.Answer)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return

            Items.Clear()
            ' iterator.Current must sit on the valueSet element; each of its element children is
            ' one item.
            Dim i As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If i.Count <= 0 Then Return

            While i.MoveNext()
                Dim newItem As New AcrossDownItem()

                ' Attributes are read by position, not by name: the first is the value and the
                ' second the answer, matching the order WriteXml writes them.
                i.Current.MoveToFirstAttribute()
                newItem.StringValue = i.Current.Value
                i.Current.MoveToNextAttribute()
                ' The answer was written as the text of a Boolean, such as "True"; text that CBool
                ' cannot convert throws.
                newItem.Answer = CBool(i.Current.Value)
                Items.Add(newItem)
                ' This moves the navigator from the attribute back to the item element before the
                ' next sibling is read.
                i.Current.MoveToParent()
            End While
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The clone gets its own Items collection holding copies of the items, so each set
            ' can be edited or disposed on its own.
            Dim clonedAcrossDownsValueSet As AcrossDownsValueSet = DirectCast(Me.MemberwiseClone(), AcrossDownsValueSet)
            clonedAcrossDownsValueSet._items = New TCollection(Of AcrossDownItem)()
            For Each item As AcrossDownItem In Me._items
                Dim newItem As New AcrossDownItem()
                newItem.NumericValue = item.NumericValue
                newItem.StringValue = item.StringValue
                newItem.Answer = item.Answer
                clonedAcrossDownsValueSet._items.Add(newItem)
            Next

            Return clonedAcrossDownsValueSet
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _items.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Private disposedValue As Boolean = False        ' To detect redundant calls

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    Public Class AcrossDownItem
        Private _numericValue As Integer
        Public Property NumericValue() As Integer
            Get
                Return _numericValue
            End Get
            Set(ByVal value As Integer)
                _numericValue = value
                ' Setting the number also stores its text, so 12 gives "12"; setting StringValue
                ' never changes NumericValue.
                _stringValue = value
            End Set
        End Property

        Private _stringValue As String
        Public Property StringValue() As String
            Get
                Return _stringValue
            End Get
            Set(ByVal value As String)
                _stringValue = value
            End Set
        End Property

        Private _answer As Boolean
        Public Property Answer() As Boolean
            Get
                Return _answer
            End Get
            Set(ByVal value As Boolean)
                _answer = value
            End Set
        End Property
    End Class
End Namespace
