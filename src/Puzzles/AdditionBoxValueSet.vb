' Stores one addition-box puzzle as a box size plus a values table, and moves both to and from
' XML. WriteXml writes a valueSet element with a boxSize attribute, then the table's own XML.
' ReadXml reads the box size first, because the table is built to that size before its values are
' read and its answers calculated. Clone and Dispose both act on the table as well.
Imports System.Xml
Imports System.Xml.XPath

Namespace Puzzles
Public Class AdditionBoxValueSet
    Implements ICloneable, IDisposable

#Region " Declarations "

    Private _valuesTable As New AdditionBoxValuesTable
    Private _boxSize As Integer = 4

#End Region

#Region " Properties "

    Public Property ValuesTable() As AdditionBoxValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As AdditionBoxValuesTable)
            _valuesTable = value
        End Set
    End Property

    Public Property BoxSize() As Integer
        Get
            Return _boxSize
        End Get
        Set(ByVal value As Integer)
            _boxSize = value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("boxSize", BoxSize)

            writer = ValuesTable.WriteXml(writer)

            writer.WriteEndElement()

        End If

        Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            ' The first attribute is taken as the box size, since WriteXml writes boxSize as the
            ' only attribute; the text is converted to Integer on assignment.
            iterator.Current.MoveToFirstAttribute()
            BoxSize = iterator.Current.Value

            ' Moves the navigator back from the attribute to the valueSet element so that its
            ' children can be selected.
            iterator.Current.MoveToParent()

            Dim itChildren As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            itChildren.MoveNext()

            ' With no child elements, the table keeps its current contents.
            If itChildren.Count > 0 Then

                ValuesTable.Build(BoxSize)
                ValuesTable.ReadXml(itChildren)
                ValuesTable.CalculateAnswers()

            End If
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

        Dim valueSet As AdditionBoxValueSet = DirectCast(Me.MemberwiseClone(), AdditionBoxValueSet)
        ' MemberwiseClone copied only the table reference, so the copy gets the table's clone
        ' instead of sharing it.
        valueSet.ValuesTable = DirectCast(Me.ValuesTable.Clone(), AdditionBoxValuesTable)

        Return valueSet

    End Function

#End Region

#Region " IDisposable Support "

    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag keeps a second Dispose call from disposing the table again.
        If Not Me.disposedValue Then
            If disposing Then

                _valuesTable.Dispose()

            End If


        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
