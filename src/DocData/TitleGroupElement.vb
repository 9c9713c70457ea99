' Lays out a title block (a picture, up to two rows of paired field text, a title with an optional
' rule, an epigraph and instructions) as positioned items in one display row, and stores, loads,
' edits and clones the settings behind it. AddToDisplayColumn works out the text area beside the
' picture, then calls AddFields, AddTitle, AddEpigraph and AddInstructions in that order, passing
' each one the running top so that each block stacks under the previous one. Each helper returns
' an ItemCollection whose Height is the vertical space that block uses. The row height is the
' taller of the picture and the stacked text, plus bottom padding. All settings live in one
' TitleGroupProperties object that the read, write, edit and font or colour change methods share.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DesignElements
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports VisualHint.SmartPropertyGrid

Namespace DocData
Public Class TitleGroupElement
    Inherits DesignElement
    ''' <summary>
    ''' Created with the field, so MyProperties is never Nothing unless a caller assigns Nothing.
    ''' </summary>
    Private _myProperties As New TitleGroupProperties
    ''' <summary>
    ''' Image drawn by AddPicture. AddPicture fills it with a default resource image the first time
    ''' it is needed, and EditElement1 replaces it after a successful edit.
    ''' </summary>
    Private _currentImage As Image
    Public Property MyProperties() As TitleGroupProperties
        Get
            Return _myProperties
        End Get
        Set(ByVal avalue As TitleGroupProperties)
            _myProperties = avalue
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    Public Property CurrentImage() As Image
        Get
            Return _currentImage
        End Get
        Set(ByVal avalue As Image)
            _currentImage = avalue
        End Set
    End Property
    ''' <summary>
    ''' The property grid is filled entirely by the properties object; the element adds no entries
    ''' of its own.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        MyProperties.GetProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Padding and border width are zeroed, so by default padLeft and padRight in
    ''' AddToDisplayColumn are 0 and the text area uses the whole column width.
    ''' </summary>
    Public Sub New()
        ElementName = "TitleGroupElement"
        Name = "Title Group"
        Padding.Left = 0
        Padding.Right = 0
        Padding.Top = 0
        Padding.Bottom = 0
        Border.LineWidth = 0
    End Sub
    ''' <summary>
    ''' Builds one DisplayElement holding one DisplayRow and adds its height to the column. Example
    ''' with zero padding, column width 600 and a 150-wide left picture: columnWidth 600, textLeft
    ''' 0+10+150=160, lineWidth 600-150=450, then 440 after the spacing is taken off.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Dim newDisplayElement As DisplayElement = Nothing
        Dim newDisplayRow As DisplayRow = Nothing
        Try
            newDisplayElement = New DisplayElement()
            newDisplayElement.DataElementIndex = Index
            newDisplayElement.DataSectionIndex = column.SectionIndex
            newDisplayElement.Width = column.Width
            Dim padLeft As Integer = Padding.Left + Border.LineWidth
            Dim padRight As Integer = Padding.Right + Border.LineWidth
            ' Border width is taken off twice more, on top of padLeft and padRight, which already
            ' include it. With width 600, padding 5 and border 2: 600-7-7-4=582.
            Dim columnWidth As Integer = column.Width - padLeft - padRight - (Border.LineWidth * 2)
            newDisplayRow = New DisplayRow(columnWidth, padLeft)
            newDisplayRow.SectionIndex = column.SectionIndex
            Dim lineWidth As Integer = columnWidth
            Dim textLeft As Integer = padLeft
            Dim extraSpace As Integer = 10
            Dim picture As Item = Nothing
            Dim top As Integer
            Dim textHeight As Integer
            Dim pictureHeight As Integer
            ' A left picture pushes the text right by its width plus the 10-unit gap. A right
            ' picture leaves the text at padLeft. Either way the picture's width comes off the
            ' line width.
            If MyProperties.Picture.PictureVisible Then
                If MyProperties.Picture.PictureAlign = PictureAlignmentEnumeration.Left Then
                    picture = AddPicture(0, padLeft, 0, columnWidth)
                    textLeft = padLeft + extraSpace + picture.Width
                Else
                    picture = AddPicture(1, padLeft, 0, columnWidth)
                    textLeft = padLeft
                End If
                picture.SectionIndex = column.SectionIndex
                picture.ElementIndex = Index
                lineWidth = columnWidth - picture.Width
                pictureHeight = picture.Height
                ' The row gets a clone of the item, and the same pattern is used for every block
                ' below, so the row's items are separate from the objects built here.
                newDisplayRow.MyItems.Add(CType(picture.Clone(), Item))
            End If
            ' Keeps at least 200 units of text width even when the picture is wide. The next clamp
            ' then moves textLeft back so that the text still ends at the column's right edge.
            ' With a 500-wide left picture: textLeft 510 becomes 410, lineWidth 100 becomes 200
            ' then 190, and 410+190=600.
            If lineWidth < 200 Then lineWidth = 200
            If textLeft > (columnWidth + padLeft + extraSpace) - 200 Then
                textLeft = (columnWidth + padLeft + extraSpace) - 200
            End If
            lineWidth -= extraSpace
            Dim groupItems As ItemCollection = Nothing
            ' Field1/Field2 form the first pair and Field3/Field4 the second. A pair is skipped
            ' only when both of its texts are blank after trimming. Each pair that is drawn moves
            ' top down by its collection height.
            If MyProperties.Fields.Field1.Trim() <> String.Empty OrElse MyProperties.Fields.Field2.Trim() <> String.Empty Then
                groupItems = AddFields(MyProperties.Fields.Field1, MyProperties.Fields.Field2, textLeft, top, lineWidth)
                top += groupItems.Height
                textHeight += groupItems.Height
                For i As Integer = 0 To groupItems.Count - 1
                    newDisplayRow.MyItems.Add(CType(groupItems(i).Clone(), Item))
                Next
            End If
            If MyProperties.Fields.Field3.Trim() <> String.Empty OrElse MyProperties.Fields.Field4.Trim() <> String.Empty Then
                groupItems = AddFields(MyProperties.Fields.Field3, MyProperties.Fields.Field4, textLeft, top, lineWidth)
                top += groupItems.Height
                textHeight += groupItems.Height
                For i As Integer = 0 To groupItems.Count - 1
                    newDisplayRow.MyItems.Add(CType(groupItems(i).Clone(), Item))
                Next
            End If
            ' AddTitle returns Nothing for an empty title, so nothing is added here and top is not
            ' moved.
            Dim titleItems As ItemCollection = AddTitle(textLeft, top, lineWidth)
            If titleItems IsNot Nothing Then
                top += titleItems.Height
                textHeight += titleItems.Height
                For i As Integer = 0 To titleItems.Count - 1
                    newDisplayRow.MyItems.Add(CType(titleItems(i).Clone(), Item))
                Next
            End If
            If MyProperties.Epigraph.Visible Then
                Dim epigraphItems As ItemCollection = AddEpigraph(textLeft, top, lineWidth)
                top += epigraphItems.Height
                textHeight += epigraphItems.Height
                For i As Integer = 0 To epigraphItems.Count - 1
                    newDisplayRow.MyItems.Add(CType(epigraphItems(i).Clone(), Item))
                Next
            End If
            ' Instructions are the last block, so top is not advanced after them; only textHeight
            ' grows.
            If MyProperties.Instructions.Visible Then
                Dim instructionItems As ItemCollection = AddInstructions(textLeft, top, lineWidth)
                textHeight += instructionItems.Height
                For i As Integer = 0 To instructionItems.Count - 1
                    newDisplayRow.MyItems.Add(CType(instructionItems(i).Clone(), Item))
                Next
            End If
            ' The row is as tall as the taller of the picture and the text stack. For example, a
            ' picture height of 120 against a text height of 90 gives 120, and then BottomPadding
            ' is added.
            If pictureHeight >= textHeight Then
                newDisplayRow.Height = pictureHeight
            Else
                newDisplayRow.Height = textHeight
            End If
            newDisplayRow.Height += MyProperties.BottomPadding
            newDisplayElement.Height = newDisplayRow.Height
            newDisplayElement.Rows.Add(newDisplayRow)
            column.Height += newDisplayElement.Height
            column.Elements.Add(newDisplayElement)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the wrapped title lines, starting at textTop plus the title's top padding, then
    ''' adds an optional horizontal rule and the bottom padding. The collection Height counts the
    ''' top padding, each line, the rule height and the bottom padding. The title is compared to an
    ''' empty string without trimming, so whitespace-only text still produces lines.
    ''' </summary>
    Private Function AddTitle(ByVal textLeft As Integer, ByVal textTop As Integer, ByVal textWidth As Integer) As ItemCollection
        If MyProperties.Title.MyText = String.Empty Then Return Nothing
        Dim newItemCollection As New ItemCollection
        Dim textTop2 As Integer = textTop
        Dim textFont As Font = Nothing
        Try
            '// EDIT THE TEXT
            textFont = New Font(MyProperties.Title.MyFont.Name, MyProperties.Title.MyFont.Size, MyProperties.Title.MyFont.Style)
            Dim textLines As ArrayList = Utilities.GetTextLines(MyProperties.Title.MyText, textWidth, textFont)
            Dim textLineHeight As Integer = FontUtilities.GetFontHeight(textFont)
            newItemCollection.Height += MyProperties.Title.TopPadding
            textTop2 += MyProperties.Title.TopPadding
            For i As Integer = 0 To textLines.Count - 1
                ' Each item gets its own clone of the font because the working font is disposed in
                ' the Finally block once layout ends.
                Dim newTextLine As New TextLineItem(CType(textLines(i), String), CType(textFont.Clone(), Font), MyProperties.Title.TitleColor, textWidth, MyProperties.Title.TextAlignment)
                newTextLine.ElementIndex = Index
                newTextLine.SectionIndex = SectionIndex
                ' Lines are placed at fixed left and top positions; the title alignment setting is
                ' passed to the item along with the full text width.
                newTextLine.SetLocationLeft(textLeft, 0)
                newTextLine.SetLocationTop(textTop2)
                newTextLine.Height = textLineHeight
                newItemCollection.Height += textLineHeight
                newItemCollection.Add(newTextLine)
                textTop2 += textLineHeight
            Next
            '// ADD THE LINE
            If MyProperties.Lines.LineVisible Then
                ' The rule spans the full text width and sits straight under the last title line,
                ' before the bottom padding.
                Dim newLine As New LineItem(MyProperties.Lines.LineColor, textWidth, MyProperties.Lines.LineWidth)
                newLine.SetLocationLeft(textLeft, textWidth)
                newLine.ElementIndex = Index
                newLine.SectionIndex = SectionIndex
                newLine.SetLocationTop(textTop2)
                newItemCollection.Height += newLine.Height
                newItemCollection.Add(newLine)
            End If
            newItemCollection.Height += MyProperties.Title.BottomPadding
            textTop2 += MyProperties.Title.BottomPadding
            Return newItemCollection
        Finally
            If textFont IsNot Nothing Then
                textFont.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lays out the epigraph as left-aligned wrapped lines followed by the epigraph's bottom
    ''' padding. Unlike the title, it has no top padding and no rule.
    ''' </summary>
    Private Function AddEpigraph(ByVal textLeft As Integer, ByVal textTop As Integer, ByVal textWidth As Integer) As ItemCollection
        Dim newItemCollection As New ItemCollection
        Dim textTop2 As Integer = textTop
        ' Blank or whitespace-only text is overwritten in the stored properties with a single
        ' space, so the change stays after this call and is saved with the element.
        If MyProperties.Epigraph.MyText.Trim() = String.Empty Then MyProperties.Epigraph.MyText = " "
        Dim textFont As Font = Nothing
        Try
            '// EDIT THE TEXT
            textFont = New Font(MyProperties.Epigraph.MyFont.Name, MyProperties.Epigraph.MyFont.Size, MyProperties.Epigraph.MyFont.Style)
            Dim textLines As ArrayList = Utilities.GetTextLines(MyProperties.Epigraph.MyText, textWidth, textFont)
            Dim textLineHeight As Integer = FontUtilities.GetFontHeight(textFont)
            For i As Integer = 0 To textLines.Count - 1
                Dim newTextLine As New TextLineItem(CType(textLines(i), String), CType(textFont.Clone(), Font), MyProperties.Epigraph.MyColor, textWidth, AlignmentEnumeration.Left)
                newTextLine.ElementIndex = Index
                newTextLine.SectionIndex = SectionIndex
                newTextLine.SetLocationLeft(textLeft, 0)
                newTextLine.SetLocationTop(textTop2)
                newTextLine.Height = textLineHeight
                newItemCollection.Height += textLineHeight
                newItemCollection.Add(newTextLine)
                textTop2 += textLineHeight
            Next
            newItemCollection.Height += MyProperties.Epigraph.BottomPadding
            textTop2 += MyProperties.Epigraph.BottomPadding
            Return newItemCollection
        Finally
            If textFont IsNot Nothing Then
                textFont.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same line layout as AddEpigraph, but with no padding at all. The collection Height is just
    ''' the line count times the font height.
    ''' </summary>
    Private Function AddInstructions(ByVal textLeft As Integer, ByVal textTop As Integer, ByVal textWidth As Integer) As ItemCollection
        Dim newItemCollection As New ItemCollection
        Dim textTop2 As Integer = textTop
        ' As with the epigraph, blank text is written back into the stored properties as a single
        ' space.
        If MyProperties.Instructions.MyText.Trim() = String.Empty Then MyProperties.Instructions.MyText = " "
        Dim textFont As Font = Nothing
        Try
            '// EDIT THE TEXT
            textFont = New Font(MyProperties.Instructions.MyFont.Name, MyProperties.Instructions.MyFont.Size, MyProperties.Instructions.MyFont.Style)
            Dim textLines As ArrayList = Utilities.GetTextLines(MyProperties.Instructions.MyText, textWidth, textFont)
            Dim textLineHeight As Integer = FontUtilities.GetFontHeight(textFont)
            For i As Integer = 0 To textLines.Count - 1
                Dim newTextLine As New TextLineItem(CType(textLines(i), String), CType(textFont.Clone(), Font), MyProperties.Instructions.MyColor, textWidth, AlignmentEnumeration.Left)
                newTextLine.ElementIndex = Index
                newTextLine.SectionIndex = SectionIndex
                newTextLine.SetLocationLeft(textLeft, 0)
                newTextLine.SetLocationTop(textTop2)
                newTextLine.Height = textLineHeight
                newItemCollection.Height += textLineHeight
                newItemCollection.Add(newTextLine)
                textTop2 += textLineHeight
            Next
            Return newItemCollection
        Finally
            If textFont IsNot Nothing Then
                textFont.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lays out two texts side by side, each wrapped to half of textWidth using integer division.
    ''' With textWidth 440, each column is 220 wide and the second starts at textLeft+220. With 441,
    ''' each is still 220. An optional rule and the fields' bottom padding follow.
    ''' </summary>
    Private Function AddFields(ByVal fieldText1 As String, ByVal fieldText2 As String, _
                               ByVal textLeft As Integer, ByVal textTop As Integer, ByVal textWidth As Integer) As ItemCollection
        Dim newItemCollection As New ItemCollection
        Dim newTextLine As TextLineItem = Nothing
        Dim columnWidth As Integer = (textWidth \ 2)
        Dim textFont As Font = Nothing
        Try
            textFont = New Font(MyProperties.Fields.MyFont.Name, MyProperties.Fields.MyFont.Size, MyProperties.Fields.MyFont.Style)
            ' Date tags in both texts are replaced before wrapping, so the wrapped widths are
            ' measured on the final text.
            fieldText1 = StringUtilities.InsertDate(fieldText1)
            fieldText2 = StringUtilities.InsertDate(fieldText2)
            Dim textLines As ArrayList = Utilities.GetTextLines(fieldText1, columnWidth, textFont)
            Dim textLines2 As ArrayList = Utilities.GetTextLines(fieldText2, columnWidth, textFont)
            Dim textLineHeight As Integer = FontUtilities.GetFontHeight(textFont)
            Dim count As Integer
            Dim textTop2 As Integer = textTop
            ' The number of rows is the longer of the two line lists. With 3 lines on the left and
            ' 1 on the right, there are 3 rows and the Height is 3 times the line height, with the
            ' right column empty below its first row.
            If textLines.Count < textLines2.Count Then count = textLines2.Count Else count = textLines.Count
            For i As Integer = 0 To count - 1

                If i < textLines.Count Then
                    newTextLine = New TextLineItem(CType(textLines(i), String), CType(textFont.Clone(), Font), MyProperties.Fields.FieldsColor, columnWidth, AlignmentEnumeration.Left)
                    newTextLine.SetLocationLeft(textLeft, 0)
                    newTextLine.ElementIndex = Index
                    newTextLine.SectionIndex = SectionIndex
                    newTextLine.SetLocationTop(textTop2)
                    newTextLine.Height = textLineHeight
                    newItemCollection.Add(newTextLine)
                End If

                If i < textLines2.Count Then
                    newTextLine = New TextLineItem(CType(textLines2(i), String), CType(textFont.Clone(), Font), MyProperties.Fields.FieldsColor, columnWidth, AlignmentEnumeration.Left)
                    newTextLine.SetLocationLeft(textLeft + columnWidth, 0)
                    newTextLine.ElementIndex = Index
                    newTextLine.SectionIndex = SectionIndex
                    newTextLine.SetLocationTop(textTop2)
                    newTextLine.Height = textLineHeight
                    newItemCollection.Add(newTextLine)
                End If

                ' Top and Height advance once per row, not once per item, because both columns
                ' share the same vertical position.
                textTop2 += textLineHeight
                newItemCollection.Height += textLineHeight

            Next

            '// ADD THE LINE
            If MyProperties.Lines.LineVisible Then
                Dim newLine As New LineItem(MyProperties.Lines.LineColor, textWidth, MyProperties.Lines.LineWidth)
                newLine.SetLocationLeft(textLeft, textWidth)
                newLine.ElementIndex = Index
                newLine.SectionIndex = SectionIndex
                newLine.SetLocationTop(textTop2)
                newItemCollection.Height += newLine.Height
                newItemCollection.Add(newLine)
            End If

            newItemCollection.Height += MyProperties.Fields.BottomPadding
            textTop2 += MyProperties.Fields.BottomPadding
            Return newItemCollection
        Finally
            If textFont IsNot Nothing Then textFont.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns an image item whose width is the image's own width and whose height is the frame
    ''' height. A pictureAlignment of 0 places it at left. Any other value right-aligns it so that
    ''' it ends at left+width.
    ''' </summary>
    Private Function AddPicture(ByVal pictureAlignment As Integer, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer) As Item
        ' With no current image, a clone of the default resource picture is stored and its name is
        ' recorded in the properties, so later layouts reuse it.
        If CurrentImage Is Nothing Then
            CurrentImage = CType(My.Resources.DefaultPicture.Clone(), Image)
            MyProperties.Picture.MyPicture = "Default Picture"
        End If
        Dim itemImage As New ImageItem(CurrentImage, CurrentImage.Width, MyProperties.Picture.FrameHeight, PictureSizeModeEnumeration.Normal, AlignmentEnumeration.Left, True)
        itemImage.SetLocationTop(top)
        If pictureAlignment = 0 Then
            itemImage.SetLocationLeft(left, 0)
        Else
            itemImage.ImageAlignment = AlignmentEnumeration.Right
            ' The left edge is taken from the item's display width after construction, so the
            ' picture's right edge lands on the right edge of the area.
            itemImage.SetLocationLeft(left + width - itemImage.Picture.DisplayWidth, 0)
        End If
        Return itemImage
    End Function
#Region "Random Epigraph"
    ''' <summary>
    ''' Picks one entry at random from the epigraph file. A missing file or an unreadable list falls
    ''' back to the built-in default text. An empty list returns an empty string instead.
    ''' </summary>
    Private Shared Function GetRandomEpigraph() As String
        Dim epigraphFilePath As String = FileUtilities.AcquireEpigraphsFilePath()
        If Not File.Exists(epigraphFilePath) Then Return GetDefaultEpigraph()
        Dim textList As ArrayList = XmlUtilities.GetCustomTextCollection(epigraphFilePath)
        If textList Is Nothing Then Return GetDefaultEpigraph()
        Dim text As String = String.Empty
        If textList.Count = 0 Then Return text
        Dim ranNum As Integer = Utilities.GetNewRandom(textList.Count)
        text = CType(textList(ranNum), String)
        Return text
    End Function
    Private Shared Function GetDefaultEpigraph() As String
        Return "The reward of a thing well done is to have done it. - Ralph Waldo Emerson (1803-1882)"
    End Function
#End Region
    ''' <summary>
    ''' Formats today's date, with no time part, in the current culture, then substitutes it for
    ''' every match of dateTag. dateTag is treated as a regular expression, not as literal text.
    ''' </summary>
    Private Shared Function InsertDate(ByVal dateFormat As String, ByVal dateTag As String, ByVal fieldText As String) As String
        Dim systemDate As String = String.Empty
        Dim currentDate As DateTime = Now()
        currentDate = currentDate.Date
        systemDate = currentDate.ToString(dateFormat, System.Globalization.CultureInfo.CurrentCulture)
        Return System.Text.RegularExpressions.Regex.Replace(fieldText, dateTag, systemDate)
    End Function
    ''' <summary>
    ''' Writes a wrapper element named by ElementName that contains the General settings followed by
    ''' the properties object. ReadElement reads them back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.mathpublisher.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyProperties.WriteProperties(writer)
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes the same settings as WriteElement but without a wrapper element, then adds the base
    ''' class options.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyProperties.WriteProperties(writer)
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator skips loading but still allows the epigraph to be replaced. For design
    ''' groups and templates, any loaded epigraph is overwritten with a random one.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "General")
            MyProperties.ReadProperties(myIterator)
        End If
        If IsDesignGroup OrElse IsTemplate Then
            MyProperties.Epigraph.MyText = GetRandomEpigraph()
        End If
    End Sub

    ''' <summary>
    ''' Unlike ReadElement, the epigraph is always replaced with a random one here, even when
    ''' nothing was read.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "General")
            MyProperties.ReadProperties(myIterator)
            MyBase.ReadOptions(myIterator)
        End If
        MyProperties.Epigraph.MyText = GetRandomEpigraph()
    End Sub

    ''' <summary>
    ''' Maps a property grid button to its editor. The return value reports whether anything
    ''' changed. Ids with no editor, including those with empty Case branches, return False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        Select Case propertyId
            Case PropertyIdEnumeration.ButtonEditTitleGroupTitleFont
                Return EditTitleFont()
            Case PropertyIdEnumeration.ButtonEditTitleGroupFieldsFont
                Return EditFieldsFont()
            Case PropertyIdEnumeration.ButtonEditTitleGroupEpigraphFont
                Return EditEpigraphFont()
            Case PropertyIdEnumeration.ButtonEditInstructionsFont
                Return EditInstructionsFont()
            Case PropertyIdEnumeration.ButtonEditElement1
                Return EditElement1()
            Case PropertyIdEnumeration.ButtonEditElement2
                Return EditElement2()
            Case PropertyIdEnumeration.ButtonEditElement3
            Case PropertyIdEnumeration.ButtonEditFont
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Opens the picture editor on a copy of the current image, so the stored image is left
    ''' untouched unless the user confirms. A missing image is first set to the default header
    ''' resource, which is assigned directly without cloning.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using dialog As New FormPictureEditor()
            If CurrentImage Is Nothing Then CurrentImage = My.Resources.DefaultHeaderImage
            dialog.OriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
            dialog.ImageFileName = MyProperties.Picture.MyPicture
            If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Confirming with no modified image counts as no change, and the stored file name
                ' is kept.
                If dialog.ModifiedOriginalImage IsNot Nothing Then
                    MyProperties.Picture.MyPicture = dialog.ImageFileName
                    CurrentImage = ImageUtilities.GetClonedImage(dialog.ModifiedOriginalImage)
                    Return True
                End If
            End If
            Return False
        End Using
    End Function
    ''' <summary>
    ''' Shows the epigraph picker preset to the current text. Any confirmed text is stored as it is,
    ''' including blank text, which AddEpigraph later turns into a single space.
    ''' </summary>
    Public Overrides Function EditElement2() As Boolean
        Using dialog As New FormEpigraphs()
            dialog.TextBoxSelection.Text = MyProperties.Epigraph.MyText
            Dim result As DialogResult = dialog.ShowDialog()
            If result = DialogResult.OK Then
                MyProperties.Epigraph.MyText = dialog.TextBoxSelection.Text
                Return True
            End If
            Return False
        End Using
    End Function
    ''' <summary>
    ''' The four font editors share one pattern: the colour option is hidden, the current font is
    ''' shown, and the chosen font is stored only on OK. Colours are changed separately through
    ''' ApplyColorChange.
    ''' </summary>
    Private Function EditTitleFont() As Boolean
        Using dialog As New FormFontDialog()
            dialog.HideColorOption = True
            dialog.MyFont = MyProperties.Title.MyFont
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                MyProperties.Title.MyFont = dialog.MyFont
                Return True
            End If
            Return False
        End Using
    End Function
    Private Function EditEpigraphFont() As Boolean
        Using dialog As New FormFontDialog()
            dialog.HideColorOption = True
            dialog.MyFont = MyProperties.Epigraph.MyFont
            If dialog.ShowDialog() = DialogResult.OK Then
                MyProperties.Epigraph.MyFont = dialog.MyFont
                Return True
            End If
            Return False
        End Using
    End Function
    Private Function EditInstructionsFont() As Boolean
        Using dialog As New FormFontDialog()
            dialog.HideColorOption = True
            dialog.MyFont = MyProperties.Instructions.MyFont
            If dialog.ShowDialog() = DialogResult.OK Then
                MyProperties.Instructions.MyFont = dialog.MyFont
                Return True
            End If
            Return False
        End Using
    End Function
    Private Function EditFieldsFont() As Boolean
        Using dialog As New FormFontDialog()
            dialog.HideColorOption = True
            dialog.MyFont = MyProperties.Fields.MyFont
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                MyProperties.Fields.MyFont = dialog.MyFont
                Return True
            End If
            Return False
        End Using
    End Function
    ''' <summary>
    ''' MemberwiseClone copies the references. The image and the properties object are then replaced
    ''' with clones, so edits to the copy's image or settings through those references do not reach
    ''' the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newElement As TitleGroupElement = CType(MemberwiseClone(), TitleGroupElement)
        If CurrentImage IsNot Nothing Then newElement.CurrentImage = CType(CurrentImage.Clone(), Image)
        newElement.MyProperties = CType(MyProperties.Clone(), TitleGroupProperties)
        Return newElement
    End Function
    ''' <summary>
    ''' A Nothing font leaves everything unchanged, and unlisted targets are ignored. The font
    ''' object is stored by reference, not copied.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
        If newFont IsNot Nothing Then
            Select Case applyChangeTo
                Case FontChangeEnumeration.TitleGroupFields
                    MyProperties.Fields.MyFont = newFont
                Case FontChangeEnumeration.TitleGroupTitle
                    MyProperties.Title.MyFont = newFont
                Case FontChangeEnumeration.TitleGroupEpigraph
                    MyProperties.Epigraph.MyFont = newFont
                Case FontChangeEnumeration.TitleGroupInstructions
                    MyProperties.Instructions.MyFont = newFont
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Only the four title group targets have an effect; any other value leaves the colours as they
    ''' are.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
        Select Case applyChangeTo
            Case ColorChangeEnumeration.TitleGroupFields
                MyProperties.Fields.FieldsColor = newColor
            Case ColorChangeEnumeration.TitleGroupTitle
                MyProperties.Title.TitleColor = newColor
            Case ColorChangeEnumeration.TitleGroupEpigraph
                MyProperties.Epigraph.MyColor = newColor
            Case ColorChangeEnumeration.TitleGroupInstructions
                MyProperties.Instructions.MyColor = newColor
        End Select
    End Sub

End Class
End Namespace
