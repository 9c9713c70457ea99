' Places an image within a frame-sized layout item. The constructor sizes the HqPicture to the
' frame according to the size mode and sets the item's Width and Height. After that, horizontal
' moves derive the picture's left edge from ImageAlignment, while vertical moves pass straight to
' the picture. Clone builds a separate picture object with the same image, display size and
' position.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations


Namespace Items

    Public Class ImageItem
        Inherits Item

#Region " Member Variables "


#End Region

#Region " Properties "

        Public Property Picture As New HqPicture

        Public Property ImageAlignment As AlignmentEnumeration

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
            ItemType = ItemTypeEnumeration.Image
        End Sub

        Public Sub New(ByVal image As Image, ByVal frameWidth As Integer, ByVal frameHeight As Integer, ByVal sizeMode As PictureSizeModeEnumeration, ByVal imageAlignment As AlignmentEnumeration, ByVal isTitleGroupImage As Boolean)
            MyBase.New()
            ItemType = ItemTypeEnumeration.Image
            If image Is Nothing Then
                ' A missing image is replaced by the BadImage resource so that later sizing and
                ' drawing still have an image to work with.
                Picture.Image = My.Resources.BadImage
            Else
                Picture.Image = image
            End If
            Picture.SetImageDisplayDimensions()
            Select Case sizeMode
                Case PictureSizeModeEnumeration.Normal
                    ' Normal mode fits by frame height first and refits by frame width only when
                    ' the height-based width exceeds the frame. For example, in a 200 by 100 frame
                    ' where fitting the height gives a width of 300, it falls back to fitting by
                    ' width.
                    Picture.SetDisplayDimensionsForHeight(frameHeight)
                    If Picture.DisplayWidth > frameWidth Then
                        Picture.SetDisplayDimensionsForWidth(frameWidth)
                    End If
                    ' A title-group image is exactly as wide as the picture. Any other image spans
                    ' the whole frame, leaving room for SetImageAlignment to shift the picture.
                    If isTitleGroupImage Then
                        Width = Picture.DisplayWidth
                    Else
                        Width = frameWidth
                    End If
                    Height = Picture.DisplayHeight
                Case PictureSizeModeEnumeration.Stretch
                    ' Stretch keeps the height fit but forces the display width to the frame
                    ' width, so the item fills the frame exactly. Size modes other than these two
                    ' leave Width and Height at 0.
                    Picture.SetDisplayDimensionsForHeight(frameHeight)
                    Picture.DisplayWidth = frameWidth
                    Width = frameWidth
                    Height = frameHeight
            End Select
            Me.ImageAlignment = imageAlignment
        End Sub

#End Region

#Region " MustOverride Implementations "

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            SetImageAlignment()
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            SetImageAlignment()
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Picture.Top = top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            Picture.Top += topAdjustment
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Runs after every horizontal move because the result depends on both Left and Width. For
        ''' Center with Left 50, Width 300 and DisplayWidth 100, the result is 50 + 200 \ 2 = 150.
        ''' Alignment values other than these three leave Picture.Left unchanged.
        ''' </summary>
        Private Sub SetImageAlignment()
            Select Case ImageAlignment
                Case AlignmentEnumeration.Left
                    Picture.Left = Left
                Case AlignmentEnumeration.Right
                    Picture.Left = Left + Width - Picture.DisplayWidth
                Case AlignmentEnumeration.Center
                    Picture.Left = Left + (Width - Picture.DisplayWidth) \ 2
            End Select
        End Sub

#End Region

#Region " ICloneable Implementation "

        Public Overrides Function Clone() As Object
            Dim newImageItem As ImageItem = CType(MemberwiseClone(), ImageItem)
            ' MemberwiseClone would leave both items pointing at one HqPicture, so the copy gets
            ' its own. Assigning Image shares the same Image object reference.
            newImageItem.Picture = New HqPicture
            newImageItem.Picture.Image = Picture.Image
            newImageItem.Picture.SetImageDisplayDimensions()
            newImageItem.Picture.SetDisplayDimensionsForHeight(Picture.DisplayHeight)
            ' The width is assigned after the height fit so that stretched proportions carry over
            ' to the copy.
            newImageItem.Picture.DisplayWidth = Picture.DisplayWidth
            newImageItem.Picture.Left = Picture.Left
            newImageItem.Picture.Top = Picture.Top

            Return newImageItem

        End Function

#End Region

#Region " Draw Methods "

        Public Overloads Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' Only the picture is drawn. HqPicture.Draw takes zoom before the two offsets.
            Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
        End Sub


#End Region

#Region " MustOverride Implementations "

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return writer
        End Function

#End Region

    End Class

End Namespace
