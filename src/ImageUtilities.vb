Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Copying, sizing, saving (Base64) and thumbnails of images. Page units are hundredths of an
''' inch, so an image's display size is its pixel size over its resolution, times 100.
''' </summary>
Public Module ImageUtilities

    ''' <summary>
    ''' An independent copy, or Nothing for Nothing.
    ''' </summary>
    Public Function GetClonedImage(ByVal image As Image) As Image
        If image Is Nothing Then Return Nothing
        Return CType(image.Clone(), Image)
    End Function

    ''' <summary>
    ''' Example: 300 pixels at 150 dpi give 200.
    ''' </summary>
    Public Function GetImageDisplayWidth(ByVal image As Image) As Integer
        If image Is Nothing Then Return 0
        Return CInt(image.Width * 100 / If(image.HorizontalResolution > 0, image.HorizontalResolution, 96))
    End Function

    Public Function GetImageDisplayHeight(ByVal image As Image) As Integer
        If image Is Nothing Then Return 0
        Return CInt(image.Height * 100 / If(image.VerticalResolution > 0, image.VerticalResolution, 96))
    End Function

    ''' <summary>
    ''' The image as PNG, Base64 encoded; String.Empty for Nothing.
    ''' </summary>
    Public Function ImageToBase64String(ByVal image As Image) As String
        If image Is Nothing Then Return String.Empty
        Using myStream As New MemoryStream
            Using myBitmap As New Bitmap(image)
                ' A new bitmap can report a resolution of 0 (Mono), which SetResolution refuses.
                If image.HorizontalResolution > 0 AndAlso image.VerticalResolution > 0 Then myBitmap.SetResolution(image.HorizontalResolution, image.VerticalResolution)
                myBitmap.Save(myStream, ImageFormat.Png)
            End Using
            Return Convert.ToBase64String(myStream.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' The image that ImageToBase64String wrote; Nothing for an empty string.
    ''' </summary>
    Public Function ImageFromBase64String(ByVal base64String As String) As Image
        If String.IsNullOrEmpty(base64String) Then Return Nothing
        Using myStream As New MemoryStream(Convert.FromBase64String(base64String))
            Using myImage As Image = Image.FromStream(myStream)
                ' The copy no longer needs the stream, which is closed here.
                Dim myBitmap As New Bitmap(myImage)
                If myImage.HorizontalResolution > 0 AndAlso myImage.VerticalResolution > 0 Then myBitmap.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
                Return myBitmap
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The whole page drawn on white and scaled down to fit width by height, keeping its
    ''' proportions.
    ''' </summary>
    Public Function GetDocumentThumbnail(ByVal page As Page, ByVal width As Integer, ByVal height As Integer) As Image
        If page Is Nothing OrElse page.Width <= 0 OrElse page.Height <= 0 Then Return Nothing
        Dim zoom As Single = Math.Min(CSng(width / page.Width), CSng(height / page.Height))
        Dim myBitmap As New Bitmap(Math.Max(1, CInt(page.Width * zoom)), Math.Max(1, CInt(page.Height * zoom)))
        Using myGraphics As Graphics = Graphics.FromImage(myBitmap)
            myGraphics.Clear(Color.White)
            page.Draw(myGraphics, 0, 0, zoom, False, False)
        End Using
        Return myBitmap
    End Function

    ''' <summary>
    ''' One section segment drawn at zoomFactor, then scaled down to fit width by height.
    ''' </summary>
    Public Function GetDesignGroupThumbnail(ByVal segment As PageSectionSegment, ByVal zoomFactor As Decimal, ByVal width As Integer, ByVal height As Integer) As Image
        If segment Is Nothing OrElse segment.Width <= 0 OrElse segment.Height <= 0 OrElse zoomFactor <= 0 Then Return Nothing
        Dim zoom As Single = CSng(zoomFactor)
        Using fullImage As New Bitmap(Math.Max(1, CInt(segment.Width * zoom)), Math.Max(1, CInt(segment.Height * zoom)))
            Using myGraphics As Graphics = Graphics.FromImage(fullImage)
                myGraphics.Clear(Color.White)
                Using myFormat As New StringFormat(StringFormat.GenericDefault)
                    myFormat.FormatFlags = StringFormatFlags.NoClip
                    segment.Draw(myGraphics, CInt(segment.Left * zoom), CInt(segment.Top * zoom), zoom, myFormat, False, False)
                End Using
            End Using
            Dim scale As Single = Math.Min(1.0F, Math.Min(CSng(width / fullImage.Width), CSng(height / fullImage.Height)))
            Dim thumbnail As New Bitmap(Math.Max(1, CInt(fullImage.Width * scale)), Math.Max(1, CInt(fullImage.Height * scale)))
            Using myGraphics As Graphics = Graphics.FromImage(thumbnail)
                myGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                myGraphics.DrawImage(fullImage, 0, 0, thumbnail.Width, thumbnail.Height)
            End Using
            Return thumbnail
        End Using
    End Function

End Module
