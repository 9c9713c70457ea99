' Holds one picture as a document element: it shows its settings in a property grid, lays the
' picture out as a single-row block in a display column, and saves and loads its settings as XML.
' The constructor sets a default picture and a frame height that matches it. Each edit method
' opens the picture editor on a copy of CurrentImage; when the user confirms and the editor
' returns an image, the method replaces CurrentImage and recomputes FrameHeight.
' AddToDisplayColumn also writes FrameHeight back from the laid-out item, then refreshes the
' workspace grid. Clone gives the copy its own Border and Padding, but it shares CurrentImage with
' the original.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.DesignElements
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' Represents an image element in a document.
''' </summary>
Public Class ImageElement
    Inherits DesignElement

#Region "Constructor"
    ''' <summary>
    ''' Creates a new instance of a <see cref="ImageElement"/>.
    ''' </summary>
    Public Sub New()
        ' WriteElement uses this value as the name of the XML element it opens.
        ElementName = "ImageElement"
        Name = "Picture"
        CurrentImage = My.Resources.DefaultHeaderImage
        ' Property initializers run before the constructor body, so this replaces the 200 default
        ' with the display height of the default picture.
        FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
        ' Padding and border width start at zero, so by default itemWidth in AddToDisplayColumn
        ' equals the full column width.
        Padding.Left = 0
        Padding.Right = 0
        Padding.Top = 0
        Padding.Bottom = 0
        Border.LineWidth = 0
    End Sub
#End Region

#Region "Public Overrides Methods"
    ''' <summary>
    ''' Each appended row is bound by property name to this instance, so the grid reads and writes
    ''' those properties directly. Border and Padding then add their own rows under the same root
    ''' category.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
        catRoot.Property.Tag = PropertyTagEnumeration.Category

        Dim prop As PropertyEnumerator = Nothing

        'Picture
        prop = propGrid.AppendProperty(catRoot, 12, "Picture", Me, NameOf(MyPicture), "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        'SizeMode
        prop = propGrid.AppendProperty(catRoot, 1, "Size Mode", Me, NameOf(SizeMode), "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines how the picture is sized. In Normal Mode, the picture's aspect ratio is maintained. In Stretch Mode, the width of the picture is stretched to fill the column and the height selected in Size Adjustment."

        'FrameHeight
        prop = propGrid.AppendProperty(catRoot, 5, "Size Adjustment", Me, NameOf(FrameHeight), "")
        ' The up/down editor works together with the PropertyValidator on FrameHeight, which
        ' enforces the 10 to 800 range stated in the comment text below.
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment =
            "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). " &
            "The picture width is automatically adjusted to maintain the picture's aspect ratio. Adjustment has no effect when Size Mode: Normal is " &
            "selected and the picture fills the width of the column. Valid range is 10 to 800."

        'Figure Align
        prop = propGrid.AppendProperty(catRoot, 1, "Alignment", Me, NameOf(PictureAlign), "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines the alignment for the image within the picture frame."

        'Border
        Border.GetProperties(propGrid, catRoot, "Border")

        'Padding
        Padding.GetProperties(propGrid, catRoot, "Padding")
    End Sub

    ''' <summary>
    ''' Adds the <see cref="ImageElement"/> to the target <see cref="DisplayColumn"/> for display.
    ''' </summary>
    ''' <param name="column">The target display column.</param>
    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        Dim leftPadding As Integer = Padding.Left
        Dim rightPadding As Integer = Padding.Right
        ' The picture width is the column width less horizontal padding. For example, a 500 column
        ' with 10 left and 10 right padding gives 480.
        Dim itemWidth As Integer = column.Width - leftPadding - rightPadding

        Dim displayElement As New DisplayElement With {
            .DataElementIndex = Index,
            .DataSectionIndex = column.SectionIndex,
            .Width = column.Width,
            .Padding = Padding,
            .Border = Border
        }

        'Create the row and add the item.
        Dim displayRow As New DisplayRow(column.Width, leftPadding)

        ' Add ImageItem.
        Dim imageItem As ImageItem
        ' A missing image falls back to the BadImage resource, so layout still produces a row.
        ' CurrentImage itself stays Nothing.
        If CurrentImage Is Nothing Then
            imageItem = New ImageItem(My.Resources.BadImage, itemWidth, FrameHeight, SizeMode, PictureAlign, False)
        Else
            imageItem = New ImageItem(CurrentImage, itemWidth, FrameHeight, SizeMode, PictureAlign, False)
        End If

        ' FrameHeight is overwritten with the height the ImageItem actually uses, so the stored
        ' value matches what is displayed. This makes layout change the element's own state.
        FrameHeight = imageItem.Picture.DisplayHeight

        ' Called on every layout of this element so the grid shows the FrameHeight written just
        ' above.
        My.Forms.FormWorkspace.RefreshDocumentPropertyGrid()
        imageItem.ElementIndex = Index
        imageItem.SectionIndex = column.SectionIndex

        imageItem.SetLocationLeft(displayRow.CurrentLeft, itemWidth)
        imageItem.SetLocationTop(displayRow.CurrentTop)
        ' The row is exactly as tall as the displayed picture. Padding and border are added to the
        ' element height afterwards, not to the row.
        displayRow.Height = imageItem.Picture.DisplayHeight

        displayRow.MyItems.Add(imageItem)
        displayElement.Height += displayRow.Height
        displayElement.Rows.Add(displayRow)
        ' Element height is the picture height plus top and bottom padding plus the border on both
        ' sides. For example, 200 + 5 + 5 + 1 × 2 = 212. With the constructor defaults it stays
        ' 200.
        displayElement.Height += (Padding.Top + Padding.Bottom + (Border.LineWidth * 2))

        ' The column grows by this element's full height, padding and border included.
        column.Height += displayElement.Height
        column.Elements.Add(displayElement)
    End Sub

    Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)
        'no action, not implemented
    End Sub

    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
        'no action, not implemented
    End Sub

    ''' <summary>
    ''' Serializes the object to the specified XmlTextWriter.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter used to serialize the data.</param>
    ''' <returns>The XmlTextWriter provided.</returns>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        ' Opens one element in the fixed namespace, then writes the general, border and padding
        ' groups in the order that ReadElement reads them back.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write General Settings
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write Border Settings
        writer = Border.WriteProperties(writer)

        'Write Padding Settings
        writer = Padding.WriteProperties(writer)

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes the same three groups as WriteElement without opening or closing an element, so the
    ''' caller must supply the enclosing element.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'Write General Settings
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write Border Settings
        writer = Border.WriteProperties(writer)

        'Write Padding Settings
        writer = Padding.WriteProperties(writer)
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator returns quietly and leaves all current settings unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        'Read General Settings
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")

        'Read Border Settings
        Border.ReadProperties(iterator)

        'Read Padding Settings
        Padding.ReadProperties(iterator)
    End Sub

    ''' <summary>
    ''' Reads exactly the same groups as ReadElement.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'Read General Settings
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")

        'Read Border Settings
        Border.ReadProperties(iterator)

        'Read Padding Settings
        Padding.ReadProperties(iterator)
    End Sub

    ''' <summary>
    ''' The editor gets a clone, so cancelling leaves CurrentImage untouched. True is returned only
    ''' when the user confirms and the editor produced an image. FrameHeight is then reset to the
    ''' new image's display height, discarding any earlier size adjustment.
    ''' </summary>
    Public Overrides Function EditItem(propertyId As PropertyIdEnumeration) As Boolean
        Using pictureEditor As New FormPictureEditor()
            pictureEditor.OriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
            Dim result As DialogResult = pictureEditor.ShowDialog
            If result = DialogResult.OK Then
                If pictureEditor.ModifiedOriginalImage IsNot Nothing Then
                    ' The result is cloned again, so the element keeps its own copy rather than
                    ' the object held by the editor form that is disposed at End Using.
                    CurrentImage = ImageUtilities.GetClonedImage(pictureEditor.ModifiedOriginalImage)
                    FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
                    Return True
                Else
                    'image removed
                    Return False
                End If
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Follows the same flow as the property-id overload, but only runs when item is not Nothing.
    ''' With Nothing it returns False without showing the editor.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item IsNot Nothing Then
            Using pictureEditor As New FormPictureEditor()
                pictureEditor.OriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
                Dim result As DialogResult = pictureEditor.ShowDialog
                If result = DialogResult.OK Then
                    If pictureEditor.ModifiedOriginalImage IsNot Nothing Then
                        CurrentImage = ImageUtilities.GetClonedImage(pictureEditor.ModifiedOriginalImage)
                        FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
                        Return True
                    Else
                        'image removed
                        Return False
                    End If
                End If
            End Using
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike the EditItem overloads, when no new image results (cancel or removal) this returns
    ''' the base class EditElement1 result instead of False.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using pictureEditor As New FormPictureEditor()
            pictureEditor.OriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
            Dim result As DialogResult = pictureEditor.ShowDialog
            If result = DialogResult.OK Then
                If pictureEditor.ModifiedOriginalImage IsNot Nothing Then
                    CurrentImage = ImageUtilities.GetClonedImage(pictureEditor.ModifiedOriginalImage)
                    FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
                    Return True
                End If
            End If
            Return MyBase.EditElement1()
        End Using
    End Function

    ''' <summary>
    ''' Creates a new <see cref="ImageElement"/> that is a copy of the current ImageElement.
    ''' </summary>
    ''' <returns>A new <see cref="ImageElement"/> that is a copy of this instance.</returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies value fields and shares reference fields, so the copy points to
        ' the same CurrentImage object as the original.
        Dim clonedElement As ImageElement = DirectCast(MemberwiseClone(), ImageElement)
        clonedElement.Border = DirectCast(Border.Clone(), BorderProperties)
        clonedElement.Padding = DirectCast(Padding.Clone(), PaddingProperties)
        ' The partly built copy goes to the base-class Clone overload, and that overload's result
        ' is returned.
        Return Clone(clonedElement)
    End Function
#End Region

#Region "Hidden Properties"
    ''' <summary>
    ''' This is the picture actually used by layout and the edit methods. When it is Nothing,
    ''' AddToDisplayColumn draws BadImage instead.
    ''' </summary>
    <Browsable(True)>
    Public Property CurrentImage As Image

    <Browsable(True)>
    Public Property MyPicture As String = String.Empty

    <Browsable(True)>
    Public Property SizeMode As PictureSizeModeEnumeration = PictureSizeModeEnumeration.Normal

    ''' <summary>
    ''' According to the grid text the unit is hundredths of an inch. The validator limits grid
    ''' edits to 10 through 800, and the 200 initializer is replaced in the constructor.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 800)>
    Public Property FrameHeight As Integer = 200

    <Browsable(True)>
    Public Property PictureAlign As AlignmentEnumeration = AlignmentEnumeration.Left

    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property EditBorder As String = String.Empty
#End Region

End Class
End Namespace
