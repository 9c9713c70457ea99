' Lays out printed pages as nested vertical boxes: a Page holds section segments, a
' PageSectionColumn holds element segments, and a PageElementSegment holds positioned items. Each
' level keeps a current top and a remaining-space count, and callers move them with increment
' methods as content is added, so both figures change together. A new element segment copies its
' column's vertical state, adds item rows, and is closed with Finish. Drawing runs downward:
' Page.Draw sets up text formatting and render quality, then draws the background, header, footer
' and each section segment; a column draws its element segments, and each element segment draws
' its own boxes and items. AddHeader and AddFooter have to run before
' SetInitialVerticalPositioning, because that method reads the header and footer heights.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

#End Region

''' <summary>
''' One physical page. Its coordinates are unscaled integers; drawing multiplies them by zoom and
''' subtracts the offsets.
''' </summary>
Public Class Page

#Region "Properties"

    Public Property Index As Integer
    Public Property Key As String = String.Empty

    ''' <summary>
    ''' PaperWidth and Width are both set from the same constructor argument.
    ''' </summary>
    Public Property PaperWidth As Integer
    Public Property Width As Integer
    Public Property Height As Integer

    ''' <summary>
    ''' The printable-area rectangle is only read by background stretch mode 1.
    ''' </summary>
    Public Property PrintableAreaLeft As Integer
    Public Property PrintableAreaTop As Integer
    Public Property PrintableAreaWidth As Integer
    Public Property PrintableAreaHeight As Integer

    ''' <summary>
    ''' The inside rectangle is the content box; HeaderHeight and FooterHeight are taken out of
    ''' InsideHeight.
    ''' </summary>
    Public Property InsideLeft As Integer
    Public Property InsideTop As Integer
    Public Property InsideWidth As Integer
    Public Property InsideHeight As Integer

    Public Property PageNumber As Integer
    Public Property HeaderHeight As Integer

    Private _currentTop As Integer
    Private _initialTop As Integer
    ''' <summary>
    ''' InitialTop and CurrentTop have separate backing fields, so advancing CurrentTop leaves
    ''' InitialTop at the starting top.
    ''' </summary>
    Public Property InitialTop As Integer
        Get
            Return _initialTop
        End Get
        Set(value As Integer)
            _initialTop = value
        End Set
    End Property
    Public Property CurrentTop As Integer
        Get
            Return _currentTop
        End Get
        Set(value As Integer)
            _currentTop = value
        End Set
    End Property

    ''' <summary>
    ''' SpaceRemaining shrinks with every increment, while MaxUsableSpace keeps the value set by
    ''' SetInitialVerticalPositioning.
    ''' </summary>
    Public Property SpaceRemaining As Integer
    Public Property MaxUsableSpace As Integer
    Public Property FooterHeight As Integer

    Public Property MyHeader As Header
    Public Property MyFooter As Footer

    Public Property CurrentSectionSegment As PageSectionSegment

    Public Property BackgroundImage As System.Drawing.Image
    ''' <summary>
    ''' Selects the destination rectangle in DrawBackground: 1 = printable area, 2 = inside area
    ''' between header and footer, 3 = whole sheet. Any other value leaves the rectangle at zero
    ''' size.
    ''' </summary>
    Public Property BackgroundStretch As Integer
    ''' <summary>
    ''' Tested against Index, not PageNumber, so only the page with Index 0 counts as the first
    ''' page.
    ''' </summary>
    Public Property BackgroundFirstPageOnly As Boolean
    Public Property BackgroundVisible As Boolean

#End Region

#Region "Collections"

    Private _SectionSegments As New MyCollections.TCollection(Of PageSectionSegment)
    Public ReadOnly Property SectionSegments As MyCollections.TCollection(Of PageSectionSegment)
        Get
            Return _SectionSegments
        End Get
    End Property

#End Region

    ''' <summary>
    ''' HeaderHeight and FooterHeight stay 0 until AddHeader and AddFooter run, and the vertical
    ''' position is unset until SetInitialVerticalPositioning.
    ''' </summary>
    Public Sub New(insideWidth As Integer, insideHeight As Integer, insideLeft As Integer, insideTop As Integer, paperWidth As Integer, pageHeight As Integer, printableAreaLeft As Integer, printableAreaTop As Integer, printableAreaWidth As Integer, printableAreaHeight As Integer, pageNumber As Integer)
        Me.PaperWidth = paperWidth
        Me.InsideWidth = insideWidth
        Me.InsideHeight = insideHeight
        Me.InsideLeft = insideLeft
        Me.InsideTop = insideTop
        Me.Width = paperWidth
        Me.Height = pageHeight
        Me.PageNumber = pageNumber
        Me.PrintableAreaLeft = printableAreaLeft
        Me.PrintableAreaTop = printableAreaTop
        Me.PrintableAreaWidth = printableAreaWidth
        Me.PrintableAreaHeight = printableAreaHeight
    End Sub

    ''' <summary>
    ''' Example: InsideTop 50, HeaderHeight 40, InsideHeight 1000, FooterHeight 30 gives CurrentTop
    ''' = InitialTop = 90 and SpaceRemaining = MaxUsableSpace = 930. After this, CurrentTop +
    ''' SpaceRemaining stays 1020 through every increment.
    ''' </summary>
    Public Sub SetInitialVerticalPositioning()
        Me.CurrentTop = Me.InsideTop + Me.HeaderHeight
        Me.InitialTop = Me.InsideTop + Me.HeaderHeight
        Me.SpaceRemaining = (Me.InsideHeight - Me.HeaderHeight - Me.FooterHeight)
        Me.MaxUsableSpace = (Me.InsideHeight - Me.HeaderHeight - Me.FooterHeight)
    End Sub

    ''' <summary>
    ''' Passing Nothing clears the header and sets its height to 0. The height is copied now, so
    ''' later layout uses this value until AddHeader is called again.
    ''' </summary>
    Public Sub AddHeader(header As Header)
        Me.MyHeader = header

        If Me.MyHeader Is Nothing Then
            Me.HeaderHeight = 0
        Else
            Me.HeaderHeight = Me.MyHeader.Height
        End If
    End Sub

    ''' <summary>
    ''' Same as AddHeader: a Nothing footer gives FooterHeight 0, and the height is copied at call
    ''' time.
    ''' </summary>
    Public Sub AddFooter(footer As Footer)
        Me.MyFooter = footer

        If Me.MyFooter Is Nothing Then
            Me.FooterHeight = 0
        Else
            Me.FooterHeight = Me.MyFooter.Height
        End If
    End Sub

    ''' <summary>
    ''' All three increment methods do the same arithmetic, so the sum of CurrentTop and
    ''' SpaceRemaining never changes. SpaceRemaining is not stopped at zero and can go negative.
    ''' </summary>
    Public Sub IncrementVerticalPositioningOnFinishElementSegment(increment As Integer)
        Me.CurrentTop += increment
        Me.SpaceRemaining -= increment
    End Sub

    Public Sub IncrementVerticalPositioningOnAddSection(increment As Integer)
        Me.CurrentTop += increment
        Me.SpaceRemaining -= increment
    End Sub

    Public Sub IncrementVerticalPositioningOnFinishSectionSegment(increment As Integer)
        Me.CurrentTop += increment
        Me.SpaceRemaining -= increment
    End Sub

    ''' <summary>
    ''' Both paths use a fresh GenericDefault StringFormat with NoClip. Only the screen path changes
    ''' the Graphics quality settings; for a printer they stay as the caller set them.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim myStringFormat As StringFormat

        If toPrinter Then
            myStringFormat = StringFormat.GenericDefault
            myStringFormat.FormatFlags = StringFormatFlags.NoClip
        Else
            myStringFormat = StringFormat.GenericDefault
            myStringFormat.FormatFlags = StringFormatFlags.NoClip
            myGraphics.SmoothingMode = SmoothingMode.HighQuality
            myGraphics.CompositingQuality = CompositingQuality.Default
            myGraphics.InterpolationMode = InterpolationMode.Bilinear
            myGraphics.PixelOffsetMode = PixelOffsetMode.Default
            myGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
            myGraphics.TextContrast = 4
        End If

        ' The background is drawn first so the header, footer and segments paint over it.
        ' DrawBackground still applies its own visibility and first-page checks.
        If Not Me.BackgroundImage Is Nothing Then
            Me.DrawBackground(myGraphics, offsetLeft, offsetTop, zoom)
        End If

        If Not Me.MyHeader Is Nothing Then
            ' The page number is pushed into the header just before it draws, so the header shows
            ' this page's number.
            Me.MyHeader.SetPageNumber(Me.PageNumber)
            Me.MyHeader.Draw(myGraphics, zoom, offsetLeft, offsetTop, myStringFormat, toPrinter)
        End If

        If Not Me.MyFooter Is Nothing Then
            Me.MyFooter.SetPageNumber(Me.PageNumber)
            Me.MyFooter.Draw(myGraphics, zoom, offsetLeft, offsetTop, myStringFormat, toPrinter)
        End If

        ' Section segments draw last, over the background, header and footer, in collection order.
        For Each myPageSectionSegment As PageSectionSegment In Me.SectionSegments
            myPageSectionSegment.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        ' The format was created for this call and is passed to every child draw, so it is
        ' disposed only after all of them finish.
        myStringFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Example for mode 2: InsideLeft 50, InsideTop 50, HeaderHeight 40, zoom 2, offsetLeft 0,
    ''' offsetTop 10 gives a destination left of 100 and a top of (50+40)*2-10 = 170.
    ''' </summary>
    Friend Sub DrawBackground(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        If Me.BackgroundImage Is Nothing Then Exit Sub
        If Me.BackgroundVisible = False Then Exit Sub
        If Me.BackgroundFirstPageOnly = True AndAlso Me.Index <> 0 Then Exit Sub

        ' The source rectangle is the whole image in pixels, which matches the GraphicsUnit.Pixel
        ' passed to DrawImage.
        Dim SourceRect As New RectangleF(0, 0, Me.BackgroundImage.Width, Me.BackgroundImage.Height)
        Dim DestinationRectLeft As Single
        Dim DestinationRectTop As Single
        Dim DestinationRectWidth As Single
        Dim DestinationRectHeight As Single

        Select Case Me.BackgroundStretch
            Case 1
                DestinationRectLeft = Me.PrintableAreaLeft * zoom - offsetLeft
                DestinationRectTop = Me.PrintableAreaTop * zoom - offsetTop
                DestinationRectWidth = Me.PrintableAreaWidth * zoom
                DestinationRectHeight = Me.PrintableAreaHeight * zoom
            Case 2
                DestinationRectLeft = Me.InsideLeft * zoom - offsetLeft
                DestinationRectTop = (Me.InsideTop + Me.HeaderHeight) * zoom - offsetTop
                DestinationRectWidth = Me.InsideWidth * zoom
                DestinationRectHeight = (Me.InsideHeight - Me.HeaderHeight - Me.FooterHeight) * zoom
            Case 3
                ' The sheet's origin scaled by zoom is still zero, so only the offsets move this
                ' rectangle.
                DestinationRectLeft = 0 - offsetLeft
                DestinationRectTop = 0 - offsetTop
                DestinationRectWidth = Me.Width * zoom
                DestinationRectHeight = Me.Height * zoom
        End Select

        Dim DestinationRect As New RectangleF(DestinationRectLeft, DestinationRectTop, DestinationRectWidth, DestinationRectHeight)

        ' If DrawImage throws either of these exceptions it is ignored, and Draw goes on to the
        ' header, footer and segments.
        Try
            graphics.DrawImage(Me.BackgroundImage, DestinationRect, SourceRect, GraphicsUnit.Pixel)
        Catch ex As ArgumentNullException
        Catch ex As System.Runtime.InteropServices.ExternalException
        End Try
    End Sub

End Class

''' <summary>
''' The part of one display element that falls in one column of one page. The constructor takes over
''' the column's vertical state minus top padding and border, AddItemRow stacks rows, and Finish
''' adds bottom padding and border to Height.
''' </summary>
Public Class PageElementSegment

#Region "Properties"

    Public Property DataElementIndex As Integer
    Public Property PageNumber As Integer
    Public Property Width As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property CurrentTop As Integer
    Public Property AbsoluteTop As Integer
    ''' <summary>
    ''' AbsoluteTop keeps the column's value, while IncrementedAbsoluteTop moves down with each row.
    ''' </summary>
    Public Property IncrementedAbsoluteTop As Integer
    Public Property PageInitialTop As Integer
    Public Property Height As Integer
    Public Property OutsidePadding As Integer
    ''' <summary>
    ''' SpaceRemaining and SoftSpaceRemaining fall together, but each starts from the matching
    ''' column figure. MaxSpace keeps the starting value of SpaceRemaining.
    ''' </summary>
    Public Property SpaceRemaining As Integer
    Public Property MaxSpace As Integer
    Public Property SoftSpaceRemaining As Integer

#End Region

    Private _Items As New Items.ItemCollection
    Public ReadOnly Property Items As Items.ItemCollection
        Get
            Return _Items
        End Get
    End Property

    ''' <summary>
    ''' These defaults are replaced by the display element's values in the constructor.
    ''' </summary>
    Public Property BackgroundColor As Color = Color.White
    Public Property Border As New Properties.Common.BorderProperties
    Public Property Padding As New Properties.Common.PaddingProperties
    Public Property AnswerBankBackgroundColor As Color = Color.White
    Public Property AnswerBankBorder As New Properties.Common.BorderProperties2
    Public Property AnswerBankPadding As New Properties.Common.PaddingProperties2

    Public Property IsActiveActivity As Boolean
    Public Property OkToPrintForLimited As Boolean

    ''' <summary>
    ''' Example: column CurrentTop 200, Padding.Top 5, Border.LineWidth 2 gives Top 200, CurrentTop
    ''' 207 and Height 7, and each space figure is the column's figure minus 7.
    ''' </summary>
    Public Sub New(sectionColumn As PageSectionColumn, displayElement As DisplayElement)
        If sectionColumn Is Nothing Then
            Throw New ArgumentNullException("sectionColumn")
        End If
        If displayElement Is Nothing Then
            Throw New ArgumentNullException("displayElement")
        End If

        Me.IsActiveActivity = displayElement.IsActiveActivity

        'Key Info
        Me.DataElementIndex = displayElement.DataElementIndex
        Me.PageNumber = sectionColumn.PageNumber

        'Appearance
        Me.Padding = displayElement.Padding
        Me.BackgroundColor = displayElement.BackgroundColor
        Me.Border = displayElement.Border
        Me.AnswerBankBackgroundColor = displayElement.AnswerBankBackgroundColor
        Me.AnswerBankBorder = displayElement.AnswerBankBorder
        Me.AnswerBankPadding = displayElement.AnswerBankPadding

        'Positioning
        Me.Left = sectionColumn.Left
        Me.Width = sectionColumn.Width
        Me.Height = Me.Padding.Top + Me.Border.LineWidth
        Me.Top = sectionColumn.CurrentTop
        Me.CurrentTop = sectionColumn.CurrentTop + Me.Padding.Top + Me.Border.LineWidth
        Me.AbsoluteTop = sectionColumn.AbsoluteTop
        Me.IncrementedAbsoluteTop = sectionColumn.IncrementedAbsoluteTop
        Me.PageInitialTop = sectionColumn.PageInitialTop
        Me.MaxSpace = sectionColumn.SpaceRemaining - Me.Padding.Top - Me.Border.LineWidth
        Me.SpaceRemaining = sectionColumn.SpaceRemaining - Me.Padding.Top - Me.Border.LineWidth
        Me.SoftSpaceRemaining = sectionColumn.SoftSpaceRemaining - Me.Padding.Top - Me.Border.LineWidth
    End Sub

    ''' <summary>
    ''' Each item gets this segment's Left and CurrentTop and the given pageIndex, not
    ''' Me.PageNumber. The segment then moves down by the row height, so the next row starts below
    ''' this one. An empty row still uses up its height.
    ''' </summary>
    Public Sub AddItemRow(displayRow As DisplayRow, pageIndex As Integer)
        'Add items & increment positioning

        For Each myItem As Items.Item In displayRow.MyItems
            myItem.PageNumber = pageIndex
            myItem.AdjustLocationLeft(Me.Left)
            myItem.AdjustLocationTop(Me.CurrentTop)
            Me.Items.Add(myItem)
        Next

        Me.IncrementVerticalPositioning(displayRow.Height)
    End Sub

    ''' <summary>
    ''' Moves all five figures by the same amount, so CurrentTop minus Height stays equal to the
    ''' first content top.
    ''' </summary>
    Private Sub IncrementVerticalPositioning(increment As Integer)
        Me.CurrentTop += increment
        Me.IncrementedAbsoluteTop += increment
        Me.Height += increment
        Me.SpaceRemaining -= increment
        Me.SoftSpaceRemaining -= increment
    End Sub

    ''' <summary>
    ''' Call once after the last row. Example: Height 7 + rows 100 + Padding.Bottom 5 + LineWidth 2
    ''' = 114. A second call would add the bottom again.
    ''' </summary>
    Public Sub Finish()
        Me.Height += Me.Padding.Bottom + Me.Border.LineWidth
    End Sub

    ''' <summary>
    ''' Drawing order is background, answer-bank box, items, border, then the inactive hatch. Each
    ''' later layer paints over the earlier ones.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If Not Me.BackgroundColor = Color.FromArgb(255, 255, 255, 255) Then
            DrawBackground(graphics, offsetLeft, offsetTop, zoom)
        End If

        ' Checks whether any item is an AnswerBank; the bank box is drawn only then, and before
        ' the items so they show on top of it.
        Dim answerBankPresent As Boolean
        For Each myItem As Items.Item In Me.Items
            If myItem.ItemType = Enumerations.ItemTypeEnumeration.AnswerBank Then
                answerBankPresent = True
                Exit For
            End If
        Next
        If answerBankPresent Then DrawAnswerBankBackgroundAndBorder(graphics, offsetLeft, offsetTop, zoom)

        For Each myItem As Items.Item In Me.Items
            myItem.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        DrawBorder(graphics, offsetLeft, offsetTop, zoom)

        ' The hatch is drawn only for printer output of an inactive activity, and last, so it
        ' covers items and border.
        If toPrinter Then
            If Not IsActiveActivity Then
                DrawInactiveActivityBackground(graphics, offsetLeft, offsetTop, zoom)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the full segment box, Top to Top + Height, which includes padding and border. Rounded
    ''' corners use the border line width.
    ''' </summary>
    Private Sub DrawBackground(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim top As Integer = Me.Top
        Dim bottom As Integer = Me.Top + Me.Height
        Dim left As Integer = Me.Left
        Dim right As Integer = Me.Left + Me.Width
        Dim width As Integer = Me.Width
        Dim height As Integer = Me.Height
        Dim borderLeft As Boolean = Me.Border.Left
        Dim borderRight As Boolean = Me.Border.Right
        Dim borderTop As Boolean = Me.Border.Top
        Dim borderBottom As Boolean = Me.Border.Bottom
        Dim borderLineWidth As Integer = Me.Border.LineWidth
        Dim borderColor As Color = Me.Border.MyColor

        If Me.Border.Rounded = False Then
            Utilities.DrawBackgroundRectangular(graphics, Me.BackgroundColor, left, top, width, height, zoom, offsetLeft, offsetTop)
        Else
            Utilities.DrawBackgroundRounded(graphics, Me.BackgroundColor, left, top, width, height, borderLineWidth, zoom, offsetLeft, offsetTop)
        End If
    End Sub

    ''' <summary>
    ''' Same box as DrawBackground, filled with a hatch pattern based on BackgroundColor.
    ''' </summary>
    Private Sub DrawInactiveActivityBackground(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim top As Integer = Me.Top
        Dim bottom As Integer = Me.Top + Me.Height
        Dim left As Integer = Me.Left
        Dim right As Integer = Me.Left + Me.Width
        Dim width As Integer = Me.Width
        Dim height As Integer = Me.Height
        Dim LineWidth As Integer = Me.Border.LineWidth

        If Me.Border.Rounded = False Then
            Utilities.DrawHatchBackgroundRectangular(graphics, Me.BackgroundColor, left, top, width, height, zoom, offsetLeft, offsetTop)
        Else
            Utilities.DrawHatchBackgroundRounded(graphics, Me.BackgroundColor, left, top, width, height, LineWidth, zoom, offsetLeft, offsetTop)
        End If
    End Sub

    ''' <summary>
    ''' The rounded variant also receives the height; both variants use only the sides flagged in
    ''' Border.
    ''' </summary>
    Private Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim top As Integer = Me.Top
        Dim bottom As Integer = Me.Top + Me.Height
        Dim left As Integer = Me.Left
        Dim right As Integer = Me.Left + Me.Width
        Dim width As Integer = Me.Width
        Dim height As Integer = Me.Height
        Dim borderLeft As Boolean = Me.Border.Left
        Dim borderRight As Boolean = Me.Border.Right
        Dim borderTop As Boolean = Me.Border.Top
        Dim borderBottom As Boolean = Me.Border.Bottom
        Dim borderLineWidth As Integer = Me.Border.LineWidth
        Dim borderColor As Color = Me.Border.MyColor

        If Me.Border.Rounded = False Then
            Utilities.DrawBorderRectangular(graphics, left, right, top, bottom, zoom, offsetLeft, offsetTop, borderLeft, borderRight, borderTop, borderBottom, borderLineWidth, borderColor)
        Else
            Utilities.DrawBorderRounded(graphics, left, right, top, bottom, height, zoom, offsetLeft, offsetTop, borderLeft, borderRight, borderTop, borderBottom, borderLineWidth, borderColor)
        End If
    End Sub

    ''' <summary>
    ''' The box runs from the first AnswerBank item's top to the last one's bottom, widened by the
    ''' bank's border and padding, and sits inside the segment's padding and border. Example: Left
    ''' 100, Width 400, padding 10 each side, LineWidth 2 gives absoluteLeft 112, absoluteRight 488,
    ''' absoluteWidth 376.
    ''' </summary>
    Private Sub DrawAnswerBankBackgroundAndBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim myItemIndex As Integer

        Dim absoluteLeft As Integer = Me.Left + Me.Padding.Left + Me.Border.LineWidth
        Dim absoluteRight As Integer = Me.Left + Me.Width - Me.Padding.Right - Me.Border.LineWidth
        Dim absoluteWidth As Integer = Me.Width - Me.Padding.Left - Me.Padding.Right - Me.Border.LineWidth * 2
        Dim top As Integer
        Dim bottom As Integer
        Dim height As Integer
        Dim borderLeft As Boolean = Me.AnswerBankBorder.Left
        Dim borderRight As Boolean = Me.AnswerBankBorder.Right
        Dim borderTop As Boolean = Me.AnswerBankBorder.Top
        Dim borderBottom As Boolean = Me.AnswerBankBorder.Bottom
        Dim borderLineWidth As Integer = Me.AnswerBankBorder.LineWidth
        Dim borderColor As Color = Me.AnswerBankBorder.MyColor

        ' The forward scan finds the first bank item and the reverse scan below finds the last, so
        ' the box spans every item between them in collection order. If no bank item existed, top
        ' and bottom would start at 0; Draw calls this only when one exists.
        For Each myItem As Items.Item In Me.Items
            If myItem.ItemType = Enumerations.ItemTypeEnumeration.AnswerBank Then
                top = myItem.Top
                Exit For
            End If
        Next
        ' Example: first bank item Top 300, bank LineWidth 1, padding top 4 gives top 295. A last
        ' item at 380 with Height 20 and padding bottom 4 gives bottom 405 and height 110.
        top -= (Me.AnswerBankBorder.LineWidth + Me.AnswerBankPadding.Top)

        For myItemIndex = Me.Items.Count - 1 To 0 Step -1
            If Me.Items(myItemIndex).ItemType = Enumerations.ItemTypeEnumeration.AnswerBank Then
                bottom = Me.Items(myItemIndex).Top + Me.Items(myItemIndex).Height
                Exit For
            End If
        Next
        bottom += Me.AnswerBankBorder.LineWidth + Me.AnswerBankPadding.Bottom
        height = bottom - top

        If Me.AnswerBankBorder.Rounded = False Then
            Dim left As Integer = absoluteLeft
            Dim right As Integer = absoluteRight
            Dim width As Integer = absoluteWidth

            ' The rectangular fill sits one unit inside every side, and the border is then drawn
            ' on the full box.
            Utilities.DrawBackgroundRectangular(graphics, Me.AnswerBankBackgroundColor, left + 1, top + 1, width - 2, height - 2, zoom, offsetLeft, offsetTop)
            Utilities.DrawBorderRectangular(graphics, absoluteLeft, absoluteRight, top, bottom, zoom, offsetLeft, offsetTop, borderLeft, borderRight, borderTop, borderBottom, borderLineWidth, borderColor)
        Else
            Dim left As Integer = absoluteLeft
            Dim right As Integer = absoluteRight
            Dim width As Integer = absoluteWidth

            ' The rounded fill moves right and down by one unit but keeps the full width and
            ' height.
            Utilities.DrawBackgroundRounded(graphics, Me.AnswerBankBackgroundColor, left + 1, top + 1, width + 0, height + 0, borderLineWidth, zoom, offsetLeft, offsetTop)
            Utilities.DrawBorderRounded(graphics, absoluteLeft, absoluteRight, top, bottom, height, zoom, offsetLeft, offsetTop, borderLeft, borderRight, borderTop, borderBottom, borderLineWidth, borderColor)
        End If
    End Sub

End Class

''' <summary>
''' One column of a section on one page. Each new element segment copies its vertical figures, and
''' the caller moves the column forward with IncrementVerticalPositioning or puts it back with
''' ResetVerticalPositioning.
''' </summary>
Public Class PageSectionColumn

#Region "Properties"

    Public Property Index As Integer
    Public Property PageNumber As Integer

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property RollbackHeight As Integer
    ''' <summary>
    ''' ResetVerticalPositioning puts both space figures back to this value.
    ''' </summary>
    Public Property MaxHeight As Integer
    Public Property MaxUsableSpace As Integer

    Public Property Left As Integer
    Public Property AbsoluteTop As Integer
    Public Property IncrementedAbsoluteTop As Integer
    Public Property Top As Integer
    Public Property CurrentTop As Integer
    Public Property PageInitialTop As Integer
    Public Property SpaceRemaining As Integer
    Public Property SoftSpaceRemaining As Integer

#End Region

#Region "Collections"

    Private _ElementSegments As New MyCollections.TCollection(Of PageElementSegment)
    Public ReadOnly Property ElementSegments As MyCollections.TCollection(Of PageElementSegment)
        Get
            Return _ElementSegments
        End Get
    End Property

#End Region

    Public Property CurrentElementSegment As PageElementSegment

    ''' <summary>
    ''' Moves all five figures by the same amount, like the element segment's own increment.
    ''' </summary>
    Public Sub IncrementVerticalPositioning(increment As Integer)
        Me.CurrentTop += increment
        Me.IncrementedAbsoluteTop += increment
        Me.SpaceRemaining -= increment
        Me.SoftSpaceRemaining -= increment
        Me.Height += increment
    End Sub

    ''' <summary>
    ''' Puts the tops and space figures back to their starting values and Height to 0.
    ''' ElementSegments and CurrentElementSegment are left as they are.
    ''' </summary>
    Public Sub ResetVerticalPositioning()
        Me.CurrentTop = Me.Top
        Me.IncrementedAbsoluteTop = Me.AbsoluteTop
        Me.SpaceRemaining = Me.MaxHeight
        Me.SoftSpaceRemaining = Me.MaxHeight
        Me.Height = 0
    End Sub

    ''' <summary>
    ''' Element segments draw in collection order, so a later segment paints over any overlap with
    ''' an earlier one.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        For Each elementSegment As PageElementSegment In Me.ElementSegments
            elementSegment.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

End Class
