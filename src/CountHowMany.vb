Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of counting exercises: rows of ten copies of a picture, and the student writes how
''' many there are. ValueSets(i) backs Items(i); every value set shows the set's picture.
''' </summary>
Public Class CountHowMany
    Inherits ValueSetExerciseSet(Of CountHowManyValueSet, CountHowManyExercise)

#Region " Properties "

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property RangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property RangeLow As Integer = 1

    ''' <summary>The picture counted in every exercise; saved with the set.</summary>
    <Browsable(True)>
    Public Property CurrentImage As Image = ImageUtilities.GetClonedImage(My.Resources.DefaultPicture)

    ''' <summary>Text of the Picture row, whose button opens the Picture Editor.</summary>
    Public Property MyPicture As String = String.Empty

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 10, 60)>
    Public Property ImageSize As Integer = 20

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator

        current = propGrid.AppendProperty(parent, 12, "Picture", Me, "MyPicture", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        current.Property.Comment = "To select or modify the picture, click the ellipsis button to display the Picture Editor."
        current = propGrid.AppendProperty(parent, 2, "Picture Size", Me, "ImageSize", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.Refresh
        current.Property.Comment = "Sets the size of each picture in pixels. Valid values: 10 to 60."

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
        KeepsOrder = True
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

    ''' <summary>The Picture row's button: the Picture Editor changes the picture of every exercise.</summary>
    Public Overrides Function EditElement1() As Boolean
        Using pictureEditor As New FormPictureEditor()
            pictureEditor.OriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
            If pictureEditor.ShowDialog() = DialogResult.OK AndAlso pictureEditor.ModifiedOriginalImage IsNot Nothing Then
                CurrentImage = ImageUtilities.GetClonedImage(pictureEditor.ModifiedOriginalImage)
                CreateExercises()
                CreateStructure()
                Return True
            End If
        End Using
        Return False
    End Function

#End Region

End Class
