' Holds a title group's picture settings: whether the picture shows, left or right alignment, the
' image itself, a picture text edited through the grid, and a frame height. GetProperties adds
' these as a "Picture" sub-category of SmartPropertyGrid rows. CurrentImage gets no row of its
' own, while MyPicture is shown with an edit button. The constructor gives each new instance the
' default header image from the resources, and Clone copies that image so a clone's bitmap is
' separate from the source's.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace DocData
Public Class TitleGroupPicture
    Implements ICloneable

#Region " Picture Settings "
    Dim _pictureVisible As Boolean = True
    Dim _alignment As PictureAlignmentEnumeration = PictureAlignmentEnumeration.Right
    ''' <summary>
    ''' The image is held by reference. The constructor sets the default, and Clone replaces it in
    ''' the copy with a duplicate.
    ''' </summary>
    Dim _currentImage As Image
    Dim _myPicture As String = String.Empty
    ''' <summary>
    ''' Height adjustment in hundredths of an inch, so the default of 160 is 1.6 inches.
    ''' </summary>
    Dim _frameHeight As Integer = 160

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim n As TitleGroupPicture
        ' MemberwiseClone copies all fields first, so at this point n.CurrentImage refers to the
        ' same Image as Me.
        n = DirectCast(Me.MemberwiseClone(), TitleGroupPicture)

        If Me.CurrentImage IsNot Nothing Then
            ' If Image.Clone throws ArgumentException, it is swallowed and the clone keeps
            ' referring to the original image.
            Try
                n.CurrentImage = DirectCast(Me.CurrentImage.Clone(), Image)
            Catch ex As ArgumentException
            End Try
        End If

        Return n
    End Function


    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property PictureVisible() As Boolean
        Get
            Return _pictureVisible
        End Get
        Set(ByVal value As Boolean)
            _pictureVisible = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Left", "Right")>
    Public Property PictureAlign() As PictureAlignmentEnumeration
        Get
            Return _alignment
        End Get
        Set(ByVal value As PictureAlignmentEnumeration)
            _alignment = value
        End Set
    End Property

    <Browsable(True)>
    Public Property CurrentImage() As Image
        Get
            Return _currentImage
        End Get
        Set(ByVal value As Image)
            _currentImage = value
        End Set
    End Property

    <Browsable(True)>
    Public Property MyPicture() As String
        Get
            Return _myPicture
        End Get
        Set(ByVal value As String)
            _myPicture = value
        End Set
    End Property

    ''' <summary>
    ''' The 10 to 800 validator range applies in the grid only; the setter stores any value.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 10, 800)>
    Public Property FrameHeight() As Integer
        Get
            Return _frameHeight
        End Get
        Set(ByVal value As Integer)
            _frameHeight = value
        End Set
    End Property


    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim theProp As PropertyEnumerator = Nothing
        Dim theSubcategory As PropertyEnumerator = Nothing

        'add sub category
        theSubcategory = propGrid.AppendSubCategory(categoryEnum, 1, "Picture")

        ' visible
        theProp = propGrid.AppendProperty(theSubcategory, 2, "Visible", Me, "PictureVisible", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")

        theProp.Property.Value.Look = New PropertyCheckboxLook
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Determine whether the picture is displayed in the title groupo."

        'picture
        theProp = propGrid.AppendProperty(theSubcategory, 12, "Picture", Me, "MyPicture", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        'align
        theProp = propGrid.AppendProperty(theSubcategory, 3, "Alignment", Me, "PictureAlign", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        theProp.Property.Value.Look = New PropertyRadioButtonLook
        ' Row height is one line per displayed value, so with the two values Left and Right the
        ' radio-button row is two lines tall.
        theProp.Property.HeightMultiplier = theProp.Property.Value.GetDisplayedValues().Length
        theProp.Property.Comment = "Specify the alignment of the picture in the title group."
        theProp.Property.Tag = PropertyTagEnumeration.Refresh

        'size adjustment
        theProp = propGrid.AppendProperty(theSubcategory, 5, "Size Adjustment", Me, "FrameHeight", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."

    End Sub

    Public Sub New()
        ' Default picture for every new title group. Clone later gives each copy its own duplicate
        ' of it.
        CurrentImage = My.Resources.DefaultHeaderImage
    End Sub

#End Region

End Class
End Namespace
