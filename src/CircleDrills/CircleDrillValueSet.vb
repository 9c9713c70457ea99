' Holds a target number and a list of values, works out one answer per value for addition,
' subtraction, multiplication or division, formats target, values and answers for display, and
' reads and writes them as XML. AddValues or ReadXml fill MyValues. CalculateSolution then
' rebuilds MyRingValues and MySolutions from MyValues, Target, Operation and SubractionDirection,
' so those three must be set before it runs. The Acquire functions read those derived lists by
' index, so they are only valid after CalculateSolution. Clone copies every list, so a clone never
' shares a list with its source.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace CircleDrills
''' <summary>
''' Represents a set of values for the Equation Circles.
''' </summary>
Public Class CircleDrillValueSet
    Implements ICloneable

    ''' <summary>
    ''' Source values for the set. Only these and Target are written to XML; ring values and
    ''' solutions are rebuilt from them by CalculateSolution.
    ''' </summary>
    Public MyValues As New List(Of Decimal)
    Public MyRingValues As New List(Of Decimal)
    Public MySolutions As New List(Of Decimal)
    Private _target As Decimal
    Private _subtractionDirection As Integer
    Private _operation As Integer
    '----------------------------------------
    '------------ PROPERTIES ----------------
    '----------------------------------------
    Public Property Target() As Decimal
        Set(ByVal value As Decimal)
            _target = value
        End Set
        Get
            Return _target
        End Get
    End Property

    Public Property SubractionDirection() As Integer
        Set(ByVal value As Integer)
            _subtractionDirection = value
        End Set
        Get
            Return _subtractionDirection
        End Get
    End Property

    Public Property Operation() As Integer
        Set(ByVal value As Integer)
            _operation = value
        End Set
        Get
            Return _operation
        End Get
    End Property


    '----------------------------------------
    '------------ METHODS -------------------
    '----------------------------------------

    Public Sub AddValues(ByVal values As List(Of Decimal))
        ' Copies the argument, so later changes to the caller's list do not reach this set.
        MyValues = New List(Of Decimal)(values)
    End Sub

    Public Sub CalculateSolution()
        ' Both derived lists are rebuilt on every call, so repeated calls do not pile up answers.
        ' An Operation outside the four handled cases leaves MySolutions empty.
        MyRingValues = New List(Of Decimal)(MyValues)
        MySolutions.Clear()
        Select Case Operation
            Case OperationEnumeration.Addition ' addition
                For i As Integer = 0 To MyRingValues.Count - 1
                    ' With Target 5 and value 3, the answer is 8.
                    MySolutions.Add(Target + MyRingValues(i))
                Next
            Case OperationEnumeration.Subtraction ' subtraction
                ' SubtractFromTarget gives Target minus value: 10 and 3 give 7. Any other
                ' direction gives value minus Target: 3 and 10 give -7.
                If SubractionDirection = CircleDrillSubtraction.SubtractionDirectionEnumeration.SubtractFromTarget Then
                    For i As Integer = 0 To MyRingValues.Count - 1
                        MySolutions.Add(Target - MyRingValues(i))
                    Next
                Else
                    For i As Integer = 0 To MyRingValues.Count - 1
                        MySolutions.Add(MyRingValues(i) - Target)
                    Next
                End If
            Case OperationEnumeration.Multiplication ' multiplication
                For i As Integer = 0 To MyRingValues.Count - 1
                    MySolutions.Add(Target * MyRingValues(i))
                Next
            ' Division is built backwards. Each source value becomes the answer and the ring shows
            ' value times Target, so Target 4 and value 6 put 24 on the ring with answer 6. No
            ' division happens, so a Target of 0 does not throw, but every ring value becomes 0.
            Case OperationEnumeration.Division ' division
                For i As Integer = 0 To MyRingValues.Count - 1
                    MySolutions.Add(MyRingValues(i))
                Next
                MyRingValues.Clear()
                For j As Integer = 0 To MySolutions.Count - 1
                    MyRingValues.Add(MySolutions(j) * Target)
                Next
        End Select
    End Sub

    Public Function AcquireTarget() As String
        Return MyMath.Utilities.NumberToCurrentCultureFormat(Target)
    End Function

    ''' <summary>
    ''' The index must lie within MySolutions, which is empty until CalculateSolution has run for a
    ''' handled operation.
    ''' </summary>
    Public Function AcquireSolution(ByVal index As Integer) As String
        Return MyMath.Utilities.NumberToCurrentCultureFormat(MySolutions(index))
    End Function

    Public Function AcquireValue(ByVal index As Integer) As String
        ' Reads the ring list rather than MyValues, so in division this returns the multiplied
        ' value, for example 24 rather than 6.
        Return MyMath.Utilities.NumberToCurrentCultureFormat(MyRingValues(index))
    End Function

    ''' <summary>
    ''' Writes a valueSet element with a target attribute and one value child per source value.
    ''' Invariant culture keeps the decimal separator the same on every machine. A Nothing writer is
    ''' returned untouched.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("target", Target.ToString(Globalization.CultureInfo.InvariantCulture))

            For i As Integer = 0 To MyValues.Count - 1
                writer.WriteElementString("value", MyValues(i).ToString(Globalization.CultureInfo.InvariantCulture))
            Next

            writer.WriteEndElement() 'end valueSet
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            Dim valueIterator As XPathNodeIterator
            Dim value As Decimal = 0 'initialize to 0

            ' The caller must already have positioned the iterator, since Current is used without
            ' MoveNext. Target is taken from the first attribute of that element.
            iterator.Current.MoveToFirstAttribute()
            Target = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            ' Returns from the attribute to the element so its child elements can be selected.
            iterator.Current.MoveToParent()

            valueIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Do While valueIterator.MoveNext()
                value = MyMath.Utilities.DecimalStringToInvariantDecimal(valueIterator.Current.Value)

                ' Appends without clearing, so reading into a set that already holds values adds
                ' to them.
                MyValues.Add(value)
            Loop
        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim sv As CircleDrillValueSet

        ' MemberwiseClone copies Target, Operation and direction. The three lists are then
        ' replaced by new copies, so editing the clone cannot change this set.
        sv = CType(MemberwiseClone(), CircleDrillValueSet)
        sv.MyValues = New List(Of Decimal)(MyValues)
        sv.MyRingValues = New List(Of Decimal)(MyRingValues)
        sv.MySolutions = New List(Of Decimal)(MySolutions)

        Return sv
    End Function

End Class
End Namespace
