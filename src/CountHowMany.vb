Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of counting exercises: rows of ten copies of a picture, and the student writes how
''' many there are. ValueSets(i) backs Items(i); every value set shows the set's picture.
''' </summary>
Public Class CountHowMany
    Inherits PictureExerciseSet(Of CountHowManyValueSet, CountHowManyExercise)

#Region " Properties "

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property RangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property RangeLow As Integer = 1

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        AppendPictureRows(propGrid, parent)
        AppendHighLow(propGrid, parent, "Count", "RangeHigh", "RangeLow", "value range", "1 to 100")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "CountHowMany"
        Name = "Count How Many"
        Instructions.Text = "Count the pictures and write how many in the box."
        HasAnswerBank = True
        NumberOfExercises = 6
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each count is drawn from the range; a count already in the set is drawn again, up to 50
    ''' times, while the range holds enough counts.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)
        ValueSets.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New CountHowManyValueSet
            For tries As Integer = 0 To 50
                valueSet.CountHowManyValue = MyRandom.Next(low, RangeHigh + 1)
                If Not ValueSets.Any(Function(other) other.CountHowManyValue = valueSet.CountHowManyValue) Then Exit For
                If tries = 50 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>Every exercise shows the set's picture.</summary>
    Protected Overrides Function CreateExercise(ByVal valueSet As CountHowManyValueSet) As CountHowManyExercise
        valueSet.MyImage = CurrentImage
        Return New CountHowManyExercise(valueSet)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As CountHowManyExercise)
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ImageSize)
    End Sub

#End Region

End Class
