' Holds a magic square's numbers in order, its size and its magic number, and chooses which
' numbers are given as hints. The numbers must be loaded through AddNumbers or ReadXml before
' CalculateSolution runs. The XML methods carry only the size and the values, so the hints and the
' magic number must be rebuilt after reading.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml.XPath

Public Class MagicSquaresValueSet
    Implements ICloneable

    Public Property SquareSize As MagicSquaresSizeEnumeration
    Public ReadOnly Property Numbers As New TCollection(Of MagicSquaresNumber)
    Public Property MagicNumber As Integer
#Region "Methods"

    ''' <summary>
    ''' Stores the caller's collection instance itself, so later changes through either reference
    ''' are seen by both.
    ''' </summary>
    Public Sub AddNumbers(numbers As TCollection(Of MagicSquaresNumber))
        _Numbers = numbers
    End Sub

    Public Sub CalculateSolution()
        Select Case SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                ' Index 4 is the middle of nine entries, and three times it gives the 3×3
                ' constant; for example, a middle of 5 gives 15.
                MagicNumber = Numbers(4).Value * 3
            Case MagicSquaresSizeEnumeration.FourXFour
                ' The 4×4 constant is the sum of the first four entries, for example 16+3+2+13 =
                ' 34.
                MagicNumber = Numbers(0).Value + Numbers(1).Value + Numbers(2).Value + Numbers(3).Value
        End Select
    End Sub

    ''' <summary>
    ''' Clears every hint first so that repeated calls don't add up; the first numberOfHints values
    ''' of a scrambled list of 9 or 16 then pick the hinted positions. Zero leaves every number
    ''' unhinted, and the count must stay within the list's length.
    ''' </summary>
    Public Sub SetHints(numberOfHints As Integer)
        Dim hintIndex As Integer
        Dim scrambledIntegers As New TCollection(Of Integer)
        For i As Integer = 0 To Numbers.Count - 1
            Numbers(i).IsHint = False
        Next
        Select Case SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                scrambledIntegers = MyMath.Utilities.GetScrambledIntegers(9)
                For i As Integer = 0 To numberOfHints - 1
                    hintIndex = scrambledIntegers(i)
                    Numbers(hintIndex).IsHint = True
                Next
                Exit Select
            Case MagicSquaresSizeEnumeration.FourXFour
                scrambledIntegers = MyMath.Utilities.GetScrambledIntegers(16)
                For i As Integer = 0 To numberOfHints - 1
                    hintIndex = scrambledIntegers(i)
                    Numbers(hintIndex).IsHint = True
                Next
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Compares values position by position and ignores hint flags; a different count returns False
    ''' at once.
    ''' </summary>
    Public Function IsEqual(target As TCollection(Of MagicSquaresNumber)) As Boolean
        If target.Count <> Numbers.Count Then
            Return False
        End If
        For i As Integer = 0 To target.Count - 1
            If Numbers(i).Value <> target(i).Value Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' CStr writes the enumeration's numeric value, which ReadXml converts back.
            writer.WriteAttributeString("squareSize", CStr(SquareSize))
            For i As Integer = 0 To Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Numbers(i).Value.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function


    ''' <summary>
    ''' Expects the iterator to be on the valueSet element: its first attribute gives the size, and
    ''' each following node's first attribute is read as a number. Numbers are appended without
    ''' clearing, and each one has IsHint False.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            Dim number As MagicSquaresNumber
            iterator.Current.MoveToFirstAttribute()
            SquareSize = CType(iterator.Current.Value, MagicSquaresSizeEnumeration)
            iterator.Current.MoveToParent()

            Do While iterator.MoveNext
                iterator.Current.MoveToFirstAttribute()
                number = New MagicSquaresNumber
                number.Value = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                Numbers.Add(number)
                iterator.Current.MoveToParent()
            Loop
        End If
    End Sub


    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedCopy As MagicSquaresValueSet = CType(MyBase.MemberwiseClone, MagicSquaresValueSet)
        ' The copy gets numbers of its own, so hints drawn on it leave the original's alone.
        clonedCopy.AddNumbers(New TCollection(Of MagicSquaresNumber))
        For Each number As MagicSquaresNumber In Numbers
            clonedCopy.Numbers.Add(New MagicSquaresNumber With {.Value = number.Value, .IsHint = number.IsHint})
        Next

        Return clonedCopy
    End Function
#End Region
End Class
