Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' An activity whose exercises show copies of one picture (Count How Many, Pictorial Addition):
''' the Picture row's button opens the Picture Editor, and Picture Size sets how large each copy
''' is drawn. The exercises keep their order.
''' </summary>
Public MustInherit Class PictureExerciseSet(Of TValueSet As {IWriteRead, New}, TExercise As Items.Exercise)
    Inherits ValueSetExerciseSet(Of TValueSet, TExercise)

#Region " Properties "

    ''' <summary>The picture counted in every exercise; saved with the set.</summary>
    <Browsable(True)>
    Public Property CurrentImage As Image = ImageUtilities.GetClonedImage(My.Resources.DefaultPicture)

    ''' <summary>Text of the Picture row, whose button opens the Picture Editor.</summary>
    Public Property MyPicture As String = String.Empty

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 10, 60)>
    Public Property ImageSize As Integer = 20

#End Region

#Region " Constructor "

    Protected Sub New()
        KeepsOrder = True
    End Sub

#End Region

#Region " Methods "

    ''' <summary>Appends the Picture and Picture Size rows.</summary>
    Protected Sub AppendPictureRows(ByVal propGrid As PropertyGrid, ByVal parent As PropertyEnumerator)
        Dim current As PropertyEnumerator = propGrid.AppendProperty(parent, 12, "Picture", Me, "MyPicture", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        current.Property.Comment = "To select or modify the picture, click the ellipsis button to display the Picture Editor."
        current = propGrid.AppendProperty(parent, 2, "Picture Size", Me, "ImageSize", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.Refresh
        current.Property.Comment = "Sets the size of each picture in pixels. Valid values: 10 to 60."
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
