''' <summary>
''' Holds the part of one display section that is laid out on one page, and builds the column areas
''' that content is placed into. The constructor copies position and space figures from the current
''' page and styling from the display section. It then creates one column for OneColumn sections and
''' two for TwoColumn and AutoColumn sections, each inset by padding and border. After the columns
''' are filled, Finish sets the segment's Height from the taller column plus padding and border.
''' Draw uses that Height, so Finish must run before Draw, or the box is drawn with zero height.
''' </summary>
Public Class PageSectionSegment

#Region "Properties"
    Public Property Index As Integer
    Public Property SectionIndex As Integer
    Public Property SectionType As Enumerations.SectionTypeEnumeration
    Public Property PageNumber As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    ''' <summary>
    ''' Copied from the page at construction. Each column receives this value minus the top and
    ''' bottom padding and two border line widths.
    ''' </summary>
    Public Property SpaceRemaining As Integer
    Public Property MaxUsableSpace As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property PageInitialTop As Integer
    ''' <summary>
    ''' Read-only and filled only by the setup routines. It stays empty if the section type matches
    ''' none of the three handled cases.
    ''' </summary>
    Public ReadOnly Property Columns As New MyCollections.TCollection(Of PageSectionColumn)
    Public Property CurrentColumn As PageSectionColumn
    ''' <summary>
    ''' The default of 16 is always overwritten by the display section's spacing in the constructor.
    ''' </summary>
    Public Property ColumnSpacing As Integer = 16
    Public Property Padding As New Properties.Common.PaddingProperties
    Public Property Border As New Properties.Common.BorderProperties
    Public Property BackgroundColor As Color = Color.White
#End Region

    ''' <summary>
    ''' Padding, Border and ColumnSpacing are assigned before the setup call because the column
    ''' offsets and space figures are computed from them.
    ''' </summary>
    Public Sub New(ByVal currentPage As Page, ByVal displaySection As DisplaySection)
        Me.PageNumber = currentPage.Index
        Me.Width = currentPage.InsideWidth
        Me.Left = currentPage.InsideLeft
        Me.Top = currentPage.CurrentTop
        Me.PageInitialTop = currentPage.InitialTop
        Me.MaxUsableSpace = currentPage.MaxUsableSpace
        Me.ColumnSpacing = displaySection.ColumnSpacing
        Me.BackgroundColor = displaySection.BackgroundColor
        Me.Border = displaySection.Border
        Me.Padding = displaySection.Padding
        Me.Border = displaySection.Border
        Me.SpaceRemaining = currentPage.SpaceRemaining
        Me.SectionIndex = displaySection.Index
        Me.SectionType = displaySection.SectionType

        ' Any other section type creates no columns, and Finish likewise does nothing for it.
        Select Case Me.SectionType
            Case Enumerations.SectionTypeEnumeration.OneColumn
                OneColumnSetup(displaySection)
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                TwoColumnSetup(displaySection)
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                AutoColumnSetup(displaySection)
        End Select
    End Sub

    ''' <summary>
    ''' Builds the single column inset from the segment's top-left by padding plus one border width.
    ''' Example: Top 100, Padding.Top 5, LineWidth 1 gives a column Top and CurrentTop of 106.
    ''' AbsoluteTop keeps the outer top of 100. The width comes from the display section's first
    ''' column, not from this segment's Width.
    ''' </summary>
    Private Sub OneColumnSetup(ByVal displaySection As DisplaySection)
        Dim width1 As Integer = displaySection.Columns(0).Width
        Dim sectionColumn As New PageSectionColumn
        With sectionColumn
            .Index = 0
            .PageNumber = Me.PageNumber
            .Width = width1
            .Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
            .Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .AbsoluteTop = Me.Top
            .IncrementedAbsoluteTop = Me.Top
            .CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .PageInitialTop = Me.PageInitialTop
            ' The border is subtracted twice, once for the top edge and once for the bottom. With
            ' padding 5 and 5 and LineWidth 1, 12 is removed.
            .SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
        End With
        Me.Columns.Add(sectionColumn)
    End Sub

    ''' <summary>
    ''' Needs a display section with at least two columns, because both Columns(0) and Columns(1)
    ''' are read.
    ''' </summary>
    Private Sub TwoColumnSetup(ByVal displaySection As DisplaySection)
        Dim width1 As Integer = displaySection.Columns(0).Width
        Dim width2 As Integer = displaySection.Columns(1).Width

        Dim sectionColumn As New PageSectionColumn
        With sectionColumn
            .Index = 0
            .PageNumber = Me.PageNumber
            .Width = width1
            .Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
            .Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .AbsoluteTop = Me.Top
            .IncrementedAbsoluteTop = Me.Top
            .CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .PageInitialTop = Me.PageInitialTop
            .SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
        End With
        Me.Columns.Add(sectionColumn)

        sectionColumn = New PageSectionColumn
        With sectionColumn
            .Index = 1
            .PageNumber = Me.PageNumber
            .Width = width2
            ' The second column starts after the first column's width and the spacing. Example:
            ' Left 50, Padding.Left 4, LineWidth 1, width1 200, spacing 16 gives column 0 at 55
            ' and column 1 at 271.
            .Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth + width1 + Me.ColumnSpacing
            .Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .AbsoluteTop = Me.Top
            .IncrementedAbsoluteTop = Me.Top
            .CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .PageInitialTop = Me.PageInitialTop
            .SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
        End With
        Me.Columns.Add(sectionColumn)
    End Sub

    ''' <summary>
    ''' Reads only the first display column, so both created columns share that width. It also seeds
    ''' SoftSpaceRemaining, which the other setups leave unset, with the same value as
    ''' SpaceRemaining.
    ''' </summary>
    Private Sub AutoColumnSetup(ByVal displaySection As DisplaySection)
        Dim width1 As Integer = displaySection.Columns(0).Width
        Dim sectionColumn As New PageSectionColumn
        With sectionColumn
            .Index = 0
            .PageNumber = Me.PageNumber
            .Width = width1
            .Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
            .Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .AbsoluteTop = Me.Top
            .IncrementedAbsoluteTop = Me.Top
            .PageInitialTop = Me.PageInitialTop
            .SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .SoftSpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
        End With
        Me.Columns.Add(sectionColumn)


        sectionColumn = New PageSectionColumn
        With sectionColumn
            .Index = 1
            .PageNumber = Me.PageNumber
            ' Takes the first column's width, not a second display column's width.
            .Width = width1
            .Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth + width1 + Me.ColumnSpacing
            .Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            .AbsoluteTop = Me.Top
            .IncrementedAbsoluteTop = Me.Top
            .PageInitialTop = Me.PageInitialTop
            .SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .SoftSpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
            .MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - Me.Border.LineWidth * 2
        End With
        Me.Columns.Add(sectionColumn)
    End Sub

    ''' <summary>
    ''' Call this after content has been placed in the columns, since it reads each column's Height.
    ''' </summary>
    Public Sub Finish()
        Select Case Me.SectionType
            Case Enumerations.SectionTypeEnumeration.OneColumn
                FinishOneColumn()
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                FinishTwoColumn()
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                FinishAutoColumn()
        End Select
    End Sub

    ''' <summary>
    ''' Example: a column Height of 300 with padding 5 and 5 and LineWidth 1 gives a segment Height
    ''' of 312.
    ''' </summary>
    Private Sub FinishOneColumn()
        Me.Height = Me.Columns(0).Height
        Me.Height = Me.Height + (Me.Padding.Top + Me.Padding.Bottom +
                                 Me.Border.LineWidth * 2)
    End Sub

    ''' <summary>
    ''' Copies the taller column's height onto the shorter one so that both columns end at the same
    ''' line. When the heights are equal, the Else branch runs and leaves them unchanged. This
    ''' routine is Public, while the other finish routines are Private.
    ''' </summary>
    Public Sub FinishTwoColumn()
        If Me.Columns(0).Height > Me.Columns(1).Height Then
            Me.Height = Me.Columns(0).Height
            Me.Columns(1).Height = Me.Columns(0).Height
        Else
            Me.Height = Me.Columns(1).Height
            Me.Columns(0).Height = Me.Columns(1).Height
        End If
        Me.Height = Me.Height + (Me.Padding.Top + Me.Padding.Bottom +
                                 Me.Border.LineWidth * 2)
    End Sub

    ''' <summary>
    ''' Applies the same equalizing of the two column heights as the two-column case, then adds the
    ''' padding and the two border widths.
    ''' </summary>
    Private Sub FinishAutoColumn()
        If Me.Columns(0).Height > Me.Columns(1).Height Then
            Me.Height = Me.Columns(0).Height
            Me.Columns(1).Height = Me.Columns(0).Height
        Else
            Me.Height = Me.Columns(1).Height
            Me.Columns(0).Height = Me.Columns(1).Height
        End If
        Me.Height = Me.Height + (Me.Padding.Top + Me.Padding.Bottom +
                                 Me.Border.LineWidth * 2)
    End Sub


    ''' <summary>
    ''' Passes zoom and the offsets unchanged to the drawing helpers and to each column. Coordinates
    ''' stay in layout units here.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Fails before anything is painted if no graphics surface is supplied.
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim sectionTop As Integer = Me.Top
        Dim sectionLeft As Integer = Me.Left
        Dim sectionRight As Integer = Me.Left + Me.Width
        Dim sectionWidth As Integer = Me.Width
        Dim sectionHeight As Integer = Me.Height
        Dim sectionBottom As Integer = Me.Top + Me.Height
        Dim displaySectionBorderLeft As Boolean = Me.Border.Left
        Dim displaySectionBorderRight As Boolean = Me.Border.Right
        Dim displaySectionBorderTop As Boolean = Me.Border.Top
        Dim displaySectionBorderBottom As Boolean = Me.Border.Bottom
        Dim displaySectionBorderLineWidth As Integer = Me.Border.LineWidth
        Dim displaySectionBorderColor As Color = Me.Border.MyColor

        ' The Rounded flag chooses between the two pairs of helpers. The rounded background helper
        ' also takes the line width, and the rounded border helper also takes the height.
        If Not Me.Border.Rounded Then
            Utilities.DrawBackgroundRectangular(graphics, Me.BackgroundColor, sectionLeft, sectionTop, sectionWidth, sectionHeight, zoom, offsetLeft, offsetTop)
            Utilities.DrawBorderRectangular(graphics, sectionLeft, sectionRight, sectionTop, sectionBottom, zoom, offsetLeft, offsetTop, displaySectionBorderLeft, displaySectionBorderRight, displaySectionBorderTop, displaySectionBorderBottom, displaySectionBorderLineWidth, displaySectionBorderColor)
        Else
            Utilities.DrawBackgroundRounded(graphics, Me.BackgroundColor, sectionLeft, sectionTop, sectionWidth, sectionHeight, displaySectionBorderLineWidth, zoom, offsetLeft, offsetTop)
            Utilities.DrawBorderRounded(graphics, sectionLeft, sectionRight, sectionTop, sectionBottom, sectionHeight, zoom, offsetLeft, offsetTop, displaySectionBorderLeft, displaySectionBorderRight, displaySectionBorderTop, displaySectionBorderBottom, displaySectionBorderLineWidth, displaySectionBorderColor)
        End If
        ' Columns are drawn after the background and border so that their content appears on top.
        ' drawKey and toPrinter are passed through without change.
        For Each column As PageSectionColumn In Me.Columns
            column.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub


End Class
