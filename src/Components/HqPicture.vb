Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Components

    ''' <summary>
    ''' An image drawn at high quality into the box Left, Top, DisplayWidth, DisplayHeight (page
    ''' units, hundredths of an inch). SetImageDisplayDimensions gives the image's own size at its
    ''' resolution; the SetDisplayDimensionsFor methods scale it, keeping its proportions.
    ''' </summary>
    Public Class HqPicture
        Implements ICloneable, IWriteRead

        Public Property Image As Image
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property DisplayWidth As Integer
        Public Property DisplayHeight As Integer

        ''' <summary>
        ''' Example: a 300 by 150 pixel image at 150 dpi gives 200 by 100. With no image both are 0.
        ''' </summary>
        Public Sub SetImageDisplayDimensions()
            If Me.Image Is Nothing Then
                Me.DisplayWidth = 0
                Me.DisplayHeight = 0
            Else
                Me.DisplayWidth = ImageUtilities.GetImageDisplayWidth(Me.Image)
                Me.DisplayHeight = ImageUtilities.GetImageDisplayHeight(Me.Image)
            End If
        End Sub

        ''' <summary>
        ''' Scales to the given width. Example: 200 by 100 set to width 50 gives 50 by 25.
        ''' </summary>
        Public Sub SetDisplayDimensionsForWidth(ByVal width As Integer)
            If Me.DisplayWidth > 0 Then
                Me.DisplayHeight = CInt(Me.DisplayHeight * width / Me.DisplayWidth)
            End If
            Me.DisplayWidth = width
        End Sub

        ''' <summary>
        ''' Scales to the given height. Example: 200 by 100 set to height 50 gives 100 by 50.
        ''' </summary>
        Public Sub SetDisplayDimensionsForHeight(ByVal height As Integer)
            If Me.DisplayHeight > 0 Then
                Me.DisplayWidth = CInt(Me.DisplayWidth * height / Me.DisplayHeight)
            End If
            Me.DisplayHeight = height
        End Sub

        ''' <summary>
        ''' Zoom comes before the offsets here, unlike XLabel.Draw.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If Me.Image Is Nothing Then Exit Sub
            Dim myMode As InterpolationMode = graphics.InterpolationMode
            graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            graphics.DrawImage(Me.Image, Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.DisplayWidth * zoom, Me.DisplayHeight * zoom)
            graphics.InterpolationMode = myMode
        End Sub

        ''' <summary>
        ''' The copy gets its own image.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As HqPicture = CType(Me.MemberwiseClone(), HqPicture)
            If Me.Image IsNot Nothing Then myClone.Image = CType(Me.Image.Clone(), Image)
            Return myClone
        End Function

#Region "XML"

        ''' <summary>
        ''' Writes one Picture element: the display size as attributes and the image as Base64 text
        ''' (empty with no image).
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
            If myWriter Is Nothing Then Return myWriter
            myWriter.WriteStartElement("Picture")
            myWriter.WriteAttributeString("displayWidth", Me.DisplayWidth.ToString(CultureInfo.InvariantCulture))
            myWriter.WriteAttributeString("displayHeight", Me.DisplayHeight.ToString(CultureInfo.InvariantCulture))
            If Me.Image IsNot Nothing Then
                myWriter.WriteString(ImageUtilities.ImageToBase64String(Me.Image))
            End If
            myWriter.WriteEndElement()
            Return myWriter
        End Function

        ''' <summary>
        ''' Reads the element WriteXml wrote, at the iterator's current position.
        ''' </summary>
        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator Is Nothing OrElse myIterator.Current Is Nothing Then Exit Sub
            Dim myValue As String = myIterator.Current.Value
            If String.IsNullOrEmpty(myValue) Then
                Me.Image = Nothing
                Me.SetImageDisplayDimensions()
                Exit Sub
            End If
            Me.Image = ImageUtilities.ImageFromBase64String(myValue)
            Me.SetImageDisplayDimensions()
            Dim myWidth As String = myIterator.Current.GetAttribute("displayWidth", String.Empty)
            Dim myHeight As String = myIterator.Current.GetAttribute("displayHeight", String.Empty)
            If myWidth <> String.Empty AndAlso myHeight <> String.Empty Then
                Me.DisplayWidth = Integer.Parse(myWidth, CultureInfo.InvariantCulture)
                Me.DisplayHeight = Integer.Parse(myHeight, CultureInfo.InvariantCulture)
            End If
        End Sub

#End Region

    End Class

End Namespace
