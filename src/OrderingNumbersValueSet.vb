' Holds the numbers of one ordering exercise with its order, grouping and decimal places, and
' derives OrderedNumbers from them. Numbers is filled by Copy, by ReadXml or directly by callers.
' None of these refresh OrderedNumbers, so CalculateSolution must be called afterwards. WriteXml
' and ReadXml save and restore the settings and Numbers only; OrderedNumbers is never stored.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class OrderingNumbersValueSet
    Implements ICloneable

    Private _numbers As New TCollection(Of Decimal)
    Private _orderedNumbers As New TCollection(Of Decimal)
    Private _order As OrderingNumbersOrderEnumeration
    ''' <summary>
    ''' Used by the exercise to format numbers when grouping is not Mixed.
    ''' </summary>
    Private _decimalPlaces As Integer
    Private _grouping As OrderingNumbersGroupingEnumeration

#Region "Properties"

    Public ReadOnly Property Numbers() As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    Public ReadOnly Property OrderedNumbers() As TCollection(Of Decimal)
        Get
            Return _orderedNumbers
        End Get
    End Property

    Public Property Order() As OrderingNumbersOrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As OrderingNumbersOrderEnumeration)
            _order = value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Public Property Grouping() As OrderingNumbersGroupingEnumeration
        Get
            Return _grouping
        End Get
        Set(ByVal value As OrderingNumbersGroupingEnumeration)
            _grouping = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Selection sort on a working copy: each pass scans the remaining values for the greatest (or
    ''' least), appends it to OrderedNumbers and removes it from the copy, so Numbers keeps its own
    ''' order. For least to greatest, 0.7, 0.25, 1 gives 0.25, 0.7, 1. An empty Numbers leaves
    ''' OrderedNumbers empty, and so does an Order outside the two cases.
    ''' </summary>
    Public Sub CalculateSolution()
        'create collection to work with
        Dim number As Decimal
        Dim largestNumber As Decimal
        Dim smallestNumber As Decimal
        Dim numbersInProcessCollection As New TCollection(Of Decimal)
        For index As Integer = 0 To Me.Numbers.Count - 1
            number = Me.Numbers(index)
            numbersInProcessCollection.Add(number)
        Next

        'ensure OrderedNumbers is empty
        Me.OrderedNumbers.Clear()

        Select Case Me.Order
            Case OrderingNumbersOrderEnumeration.GreatestToLeast
                For orderedIndex As Integer = 0 To Me.Numbers.Count - 1
                    ' A pass starts from the first remaining value, so it always picks a real number.
                    largestNumber = numbersInProcessCollection(0)
                    For collectionIndex As Integer = 0 To numbersInProcessCollection.Count - 1
                        number = numbersInProcessCollection(collectionIndex)
                        If number > largestNumber Then
                            largestNumber = number
                        End If
                    Next
                    Me.OrderedNumbers.Add(largestNumber)
                    For collectionIndex As Integer = 0 To numbersInProcessCollection.Count - 1
                        number = numbersInProcessCollection(collectionIndex)
                        If number = largestNumber Then
                            numbersInProcessCollection.Remove(largestNumber)
                            Exit For
                        End If
                    Next

                Next
            Case OrderingNumbersOrderEnumeration.LeastToGreatest
                For orderedIndex As Integer = 0 To Me.Numbers.Count - 1
                    ' A pass starts from the first remaining value, so it always picks a real number.
                    smallestNumber = numbersInProcessCollection(0)
                    For collectionIndex As Integer = 0 To numbersInProcessCollection.Count - 1
                        number = numbersInProcessCollection(collectionIndex)
                        ' With <= ties pick the last equal value, while > in the other case keeps
                        ' the first; this only shows when equal decimals differ in trailing zeros,
                        ' such as 1.5 and 1.50.
                        If number <= smallestNumber Then
                            smallestNumber = number
                        End If
                    Next
                    Me.OrderedNumbers.Add(smallestNumber)
                    For collectionIndex As Integer = 0 To numbersInProcessCollection.Count - 1
                        number = numbersInProcessCollection(collectionIndex)
                        If number = smallestNumber Then
                            numbersInProcessCollection.Remove(smallestNumber)
                            Exit For
                        End If
                    Next

                Next
        End Select
    End Sub
    ''' <summary>
    ''' Appends the values of target to Numbers without clearing it first, so copying into a set
    ''' that already has numbers keeps them.
    ''' </summary>
    Public Sub Copy(ByVal target As TCollection(Of Decimal))
        Dim number As Decimal

        For index As Integer = 0 To target.Count - 1
            number = target(index)

            Me.Numbers.Add(number)
        Next

    End Sub

    ''' <summary>
    ''' Compares Numbers with target position by position, so the same values in another order count
    ''' as unequal; Decimal equality ignores trailing zeros, so 1.5 equals 1.50.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of Decimal)) As Boolean
        If target.Count <> Me.Numbers.Count Then
            Return False
        Else
            For index As Integer = 0 To target.Count - 1
                If Me.Numbers(index) <> target(index) Then
                    Return False
                End If
            Next
            Return True
        End If

    End Function

#Region "XML"

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer is returned without writing anything.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Enums are stored as their integer values and numbers in invariant culture, so a file
            ' reads back the same under any locale. ReadXml reads these attributes by position, so
            ' their order here must stay order, grouping, decimalPlaces.
            writer.WriteAttributeString("order", CStr(CInt(Me.Order)))
            writer.WriteAttributeString("grouping", CStr(CInt(Me.Grouping)))
            writer.WriteAttributeString("decimalPlaces", Me.DecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture))

            For index As Integer = 0 To Me.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.Numbers(index).ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement() 'end value set
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Current must be on the valueSet element. Its three attributes are read by position, and
    ''' every later node the iterator yields is taken as a number whose first attribute holds the
    ''' value. Numbers are appended without clearing, and OrderedNumbers is not recomputed.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        Dim number As Decimal

        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Order = CType(CInt(iterator.Current.Value), OrderingNumbersOrderEnumeration)

            iterator.Current.MoveToNextAttribute()
            Me.Grouping = CType(CInt(iterator.Current.Value), OrderingNumbersGroupingEnumeration)

            iterator.Current.MoveToNextAttribute()
            Me.DecimalPlaces = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToParent()

            While iterator.MoveNext
                iterator.Current.MoveToFirstAttribute()
                number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Me.Numbers.Add(number)

                iterator.Current.MoveToParent()
            End While
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Gives the copy its own Numbers and OrderedNumbers collections, so filling or clearing one
    ''' set's lists leaves the other's alone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim o As OrderingNumbersValueSet = CType(Me.MemberwiseClone, OrderingNumbersValueSet)
        o._numbers = CType(Me._numbers.Clone, TCollection(Of Decimal))
        o._orderedNumbers = CType(Me._orderedNumbers.Clone, TCollection(Of Decimal))
        Return o
    End Function
#End Region
End Class
