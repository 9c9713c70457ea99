Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MyMath
    ''' <summary>
    ''' The number groups of an exercise set, one per exercise, and the drawing of their values.
    ''' A group is a duplicate when an earlier group holds the same generated values in the same
    ''' order.
    ''' </summary>
    Public Class NumberSet
        Implements ICloneable

        ''' <summary>
        ''' Draws per group before a duplicate is kept (and counted).
        ''' </summary>
        Private Const MaxAttempts As Integer = 1000

        Private _groups As New TCollection(Of NumberGroup)

#Region "Properties"

        Public ReadOnly Property Groups() As TCollection(Of NumberGroup)
            Get
                Return _groups
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The low value to use: high when low exceeds it.
        ''' </summary>
        Public Shared Function CheckMinValue(ByVal low As Long, ByVal high As Long) As Long
            Return Utilities.CheckMinValue(low, high)
        End Function

        Public Shared Function CheckMinValue(ByVal low As Integer, ByVal high As Integer) As Integer
            Return Utilities.CheckMinValue(low, high)
        End Function

        ''' <summary>
        ''' True when one of the groups before groupIndex has the same generated values as group.
        ''' </summary>
        Public Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal group As NumberGroup) As Boolean
            For i As Integer = 0 To Math.Min(groupIndex, _groups.Count) - 1
                Dim earlier As NumberGroup = _groups(i)
                If earlier.Numbers.Count = group.Numbers.Count Then
                    Dim same As Boolean = True
                    For j As Integer = 0 To group.Numbers.Count - 1
                        If earlier.Numbers(j).GeneratedValue <> group.Numbers(j).GeneratedValue Then
                            same = False
                            Exit For
                        End If
                    Next
                    If same Then Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Replaces the groups with count groups of two numbers, filled as GenerateNumberPairs2 fills
        ''' them.
        ''' </summary>
        Public Function GenerateNumberPairs(ByVal count As Integer, ByVal low1 As Long, ByVal high1 As Long, ByVal distribution1 As DistributionEnumeration, ByVal low2 As Long, ByVal high2 As Long, ByVal distribution2 As DistributionEnumeration, Optional ByVal adjust As Func(Of Long, Long, Long()) = Nothing) As Integer
            _groups.Clear()
            For i As Integer = 0 To count - 1
                Dim group As New NumberGroup
                group.Numbers.Add(New Number)
                group.Numbers.Add(New Number)
                _groups.Add(group)
            Next
            Return GenerateNumberPairs2(low1, high1, distribution1, low2, high2, distribution2, adjust)
        End Function

        ''' <summary>
        ''' Fills the two numbers of every group: the first from low1 to high1, the second from low2
        ''' to high2, the pair then passed through adjust when one is given. Returns how many groups
        ''' kept a duplicate after all attempts.
        ''' </summary>
        Public Function GenerateNumberPairs2(ByVal low1 As Long, ByVal high1 As Long, ByVal distribution1 As DistributionEnumeration, ByVal low2 As Long, ByVal high2 As Long, ByVal distribution2 As DistributionEnumeration, Optional ByVal adjust As Func(Of Long, Long, Long()) = Nothing) As Integer
            low1 = CheckMinValue(low1, high1)
            low2 = CheckMinValue(low2, high2)
            Dim ranges1 As TCollection(Of DigitRange) = Utilities.SetRanges(low1, high1)
            Dim ranges2 As TCollection(Of DigitRange) = Utilities.SetRanges(low2, high2)
            Dim duplicates As Integer
            For i As Integer = 0 To _groups.Count - 1
                Dim group As NumberGroup = _groups(i)
                For attempt As Integer = 0 To MaxAttempts
                    Dim pair() As Long = {Utilities.GetRandomLong(low1, high1, distribution1, ranges1), Utilities.GetRandomLong(low2, high2, distribution2, ranges2)}
                    If adjust IsNot Nothing Then pair = adjust(pair(0), pair(1))
                    group.Numbers(0).GeneratedValue = pair(0)
                    group.Numbers(1).GeneratedValue = pair(1)
                    If Not CheckForDuplicates(i, group) Then Exit For
                    If attempt = MaxAttempts Then duplicates += 1
                Next
            Next
            Return duplicates
        End Function

        ''' <summary>
        ''' Fills every number of every group from low to high. Returns how many groups kept a
        ''' duplicate after all attempts.
        ''' </summary>
        Public Function GenerateNewValues(ByVal low As Long, ByVal high As Long, ByVal distribution As DistributionEnumeration) As Integer
            low = CheckMinValue(low, high)
            Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
            Dim duplicates As Integer
            For i As Integer = 0 To _groups.Count - 1
                Dim group As NumberGroup = _groups(i)
                For attempt As Integer = 0 To MaxAttempts
                    For Each number As Number In group.Numbers
                        number.GeneratedValue = Utilities.GetRandomLong(low, high, distribution, ranges)
                    Next
                    If Not CheckForDuplicates(i, group) Then Exit For
                    If attempt = MaxAttempts Then duplicates += 1
                Next
            Next
            Return duplicates
        End Function

        ''' <summary>
        ''' Adds a group for each child of the Exercises element under iterator, with a number for
        ''' each child of that: its value and decimalPlaces attributes, as the exercises write them.
        ''' </summary>
        Public Sub ReadGroups(ByVal iterator As XPathNodeIterator)
            Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            exerciseIterator.MoveNext()
            exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            While exerciseIterator.MoveNext()
                Dim group As New NumberGroup
                Dim numberIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
                While numberIterator.MoveNext()
                    Dim number As New Number
                    number.GeneratedValue = Long.Parse(numberIterator.Current.GetAttribute("value", String.Empty), Globalization.CultureInfo.InvariantCulture)
                    number.DecimalPlaces = Integer.Parse(numberIterator.Current.GetAttribute("decimalPlaces", String.Empty), Globalization.CultureInfo.InvariantCulture)
                    group.Numbers.Add(number)
                End While
                _groups.Add(group)
            End While
        End Sub

        ''' <summary>
        ''' The copy has its own groups.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As NumberSet = CType(Me.MemberwiseClone(), NumberSet)
            copy._groups = CType(_groups.Clone(), TCollection(Of NumberGroup))
            Return copy
        End Function

#End Region
    End Class
End Namespace
