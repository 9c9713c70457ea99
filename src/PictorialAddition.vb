Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of pictorial additions: two groups of the same picture, to be counted and added.
''' ValueSets(i) backs Items(i); every value set shows the set's picture.
''' </summary>
Public Class PictorialAddition
    Inherits PictureExerciseSet(Of PictorialAdditionValueSet, PictorialAdditionExercise)

#Region " Properties "

    ''' <summary>
    ''' The range of the first addend, drawn by GenerateNewData from its RangeLow and RangeHigh.
    ''' </summary>
    Public Property Addend1 As New PictorialAdditionAddend1

    Public Property Addend2 As New PictorialAdditionAddend2

    ''' <summary>
    ''' Holds the Limit switch and the MinimumSum and MaximumSum that GenerateNewData keeps the sums
    ''' within.
    ''' </summary>
    Public Property LimitSums As New PictorialAdditionLimitSums

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        ' The Picture and Picture Size rows come before the addend and sum groups.
        AppendPictureRows(propGrid, parent)
        Addend1.GetProperties(propGrid, parent, "First Addend")
        Addend2.GetProperties(propGrid, parent, "Second Addend")
        LimitSums.GetProperties(propGrid, parent, "Limit Sums")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "PictorialAddition"
        Name = "Pictorial Addition"
        Instructions.Text = "Count the pictures and write the sum in the box."
        HasAnswerBank = True
        NumberOfExercises = 6
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each addend is drawn from its range. With Apply Limits the pair is drawn again (up to 100
    ''' times) until its sum lies between the minimum and maximum sums; then a sum in that range
    ''' is drawn and split in two. A pair already in the set is drawn again, up to 50 times.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low1 As Integer = MyMath.Utilities.CheckMinValue(Addend1.RangeLow, Addend1.RangeHigh)
        Dim low2 As Integer = MyMath.Utilities.CheckMinValue(Addend2.RangeLow, Addend2.RangeHigh)
        ' The minimum sum goes through CheckMinValue with the maximum, as the addend low ends do
        ' above.
        Dim minimumSum As Integer = MyMath.Utilities.CheckMinValue(LimitSums.MinimumSum, LimitSums.MaximumSum)

        ValueSets.Clear()
        ' Counts the pairs kept even though they repeat an earlier pair. It is reset for each new
        ' draw.
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New PictorialAdditionValueSet
            ' Tries 0 to 50 make 51 attempts. The same value set is overwritten on each try, so
            ' only the last pair drawn is kept.
            For tries As Integer = 0 To 50
                valueSet.Value1 = MyRandom.Next(low1, Addend1.RangeHigh + 1)
                valueSet.Value2 = MyRandom.Next(low2, Addend2.RangeHigh + 1)
                If LimitSums.Limit Then
                    Dim k As Integer = 0
                    ' Solution is Value1 + Value2, so each check reads the pair just drawn. The
                    ' first check tests the pair drawn above, and 100 redraws follow at most.
                    Do While (valueSet.Solution < minimumSum OrElse valueSet.Solution > LimitSums.MaximumSum) AndAlso k < 100
                        valueSet.Value1 = MyRandom.Next(low1, Addend1.RangeHigh + 1)
                        valueSet.Value2 = MyRandom.Next(low2, Addend2.RangeHigh + 1)
                        k += 1
                    Loop
                    ' After 100 redraws the pair is built from a sum instead. With sums 5 to 10, a
                    ' target of 8 and a Value1 of 3 give 3 + 5. Value1 is drawn from 0 to the
                    ' target, without regard to the addend ranges.
                    If k = 100 Then
                        Dim targetSum As Integer = MyRandom.Next(minimumSum, LimitSums.MaximumSum + 1)
                        valueSet.Value1 = MyRandom.Next(targetSum + 1)
                        valueSet.Value2 = targetSum - valueSet.Value1
                    End If
                End If
                ' Pairs count as the same only in the same order, so 3 + 4 and 4 + 3 are both
                ' allowed.
                If Not ValueSets.Any(Function(other) other.Value1 = valueSet.Value1 AndAlso other.Value2 = valueSet.Value2) Then Exit For
                ' On the last try a pair that is still a duplicate is kept and counted.
                If tries = 50 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        ' When any duplicate was kept, ShowDuplicates is set for the set.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>Every exercise shows the set's picture.</summary>
    Protected Overrides Function CreateExercise(ByVal valueSet As PictorialAdditionValueSet) As PictorialAdditionExercise
        ' Every value set gets the same CurrentImage object, so all exercises show one picture.
        valueSet.MyImage = CurrentImage
        Return New PictorialAdditionExercise(valueSet)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As PictorialAdditionExercise)
        ' ImageSize is passed along with the font and colors, so Picture Size changes how large
        ' each copy is drawn.
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ImageSize)
    End Sub

#End Region

#Region " Xml "

    ''' <summary>The addend and sum ranges follow the General properties.</summary>
    Protected Overrides Function WriteOwnOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' The base options are written first. The three groups follow under the element names that
        ' ReadOwnOptions looks for.
        writer = MyBase.WriteOwnOptions(writer)
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")
        Return writer
    End Function

    Protected Overrides Sub ReadOwnOptions(ByVal iterator As XPathNodeIterator)
        MyBase.ReadOwnOptions(iterator)
        ' These element names must match the ones WriteOwnOptions writes.
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2")
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums")
    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' Each option group is replaced with its own Clone, so changes to the copy's ranges go to
        ' those clones.
        Dim cln As PictorialAddition = CType(MyBase.Clone(), PictorialAddition)
        cln.Addend1 = CType(Addend1.Clone(), PictorialAdditionAddend1)
        cln.Addend2 = CType(Addend2.Clone(), PictorialAdditionAddend2)
        cln.LimitSums = CType(LimitSums.Clone(), PictorialAdditionLimitSums)
        Return cln
    End Function

#End Region

End Class
