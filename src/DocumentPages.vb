''' <summary>
''' Splits display sections into pages by measuring element rows against the vertical space left in
''' the current page, section segment and column. When a row does not fit, it starts a new element
''' segment, section segment or page. Callers set print settings and page dimensions, build the
''' header and footer templates, and call AddNewPage to open the first page; then they pass sections
''' to AddDisplaySectionToPages in reading order, because every layout reads and moves the shared
''' m_current* fields. One-column sections fill column 0. Two-column sections place the taller
''' column first, then replay the other column from the page where the section started. Auto-column
''' sections flow one content column into two page columns, balancing their heights when the content
''' is short.
''' </summary>
Public Class DocumentPages
    Implements IDisposable
    'Temporary construction variables
    Private m_currentPage As Page
    ''' <summary>
    ''' Index in Pages of the page being filled; AddDisplaySectionToPages resets it to the last page
    ''' before each layout so TwoColumnLayout can record where a section starts.
    ''' </summary>
    Private m_currentPageIndex As Integer
    ''' <summary>
    ''' Section segment that the running layout adds element segments to; it is replaced whenever a
    ''' section continues in a new segment or on a new page.
    ''' </summary>
    Private m_currentSectionSegment As PageSectionSegment
    Private m_currentSectionColumn As PageSectionColumn
    ''' <summary>
    ''' Which of the two page columns AutoColumnLayout is filling, 0 or 1.
    ''' </summary>
    Private m_currentSectionColumnIndex As Integer
    ''' <summary>
    ''' AddNewPage sets this from the new page's InitialTop. When a column or element segment's
    ''' IncrementedAbsoluteTop equals it, the content already starts at the top of a fresh page, so
    ''' the layouts place the row there instead of breaking again.
    ''' </summary>
    Private m_pageInitialTop As Integer 'Used to determine if a new page was created between successive calls within the same column

    'Rollback variables
    Private m_rollbackPage As Page
    ''' <summary>
    ''' The rollback fields track the second column of a two-column section as it is replayed from
    ''' the page and section segment where the section began, independently of the m_current* fields
    ''' that the first column advanced.
    ''' </summary>
    Private m_rollbackPageIndex As Integer
    Private m_rollbackSectionSegment As PageSectionSegment
    ''' <summary>
    ''' Position of the rollback segment within its page; when the rollback moves to the next page,
    ''' the same position is used there, clamped to that page's segment count.
    ''' </summary>
    Private m_rollbackSectionSegmentIndex As Integer
    Private m_rollbackSectionColumn As PageSectionColumn

    Private m_displayRowCounter As Integer
    ''' <summary>
    ''' Supplies the margins read by SetPageDimensions and the printable area passed to every new
    ''' Page.
    ''' </summary>
    Private _printSettings As New Properties.Common.PrintSettings
    <System.ComponentModel.Browsable(True)>
    Public Property PrintSettings() As Properties.Common.PrintSettings
        Get
            Return _printSettings
        End Get
        Set(ByVal value As Properties.Common.PrintSettings)
            _printSettings = value
        End Set
    End Property
    Private _myHeaderProperties As New HeaderProperties
    Public Property MyHeaderProperties() As HeaderProperties
        Get
            Return _myHeaderProperties
        End Get
        Set(ByVal value As HeaderProperties)
            _myHeaderProperties = value
        End Set
    End Property
    Private _myFooterProperties As New FooterProperties
    Public Property MyFooterProperties() As FooterProperties
        Get
            Return _myFooterProperties
        End Get
        Set(ByVal value As FooterProperties)
            _myFooterProperties = value
        End Set
    End Property
    Private _filePath As String = String.Empty
    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property
    Private _fileName As String = String.Empty
    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property
    Private _pages As New PageCollection
    Public ReadOnly Property Pages() As PageCollection
        Get
            Return _pages
        End Get
    End Property
    Private _pageInsideLeft As Integer
    Public Property PageInsideLeft() As Integer
        Get
            Return _pageInsideLeft
        End Get
        Set(ByVal value As Integer)
            _pageInsideLeft = value
        End Set
    End Property
    Private _pageInsideRight As Integer
    Public Property PageInsideRight() As Integer
        Get
            Return _pageInsideRight
        End Get
        Set(ByVal value As Integer)
            _pageInsideRight = value
        End Set
    End Property
    Private _pageInsideTop As Integer
    Public Property PageInsideTop() As Integer
        Get
            Return _pageInsideTop
        End Get
        Set(ByVal value As Integer)
            _pageInsideTop = value
        End Set
    End Property
    ''' <summary>
    ''' These defaults match the fallback dimensions used by SetPageDimensions.
    ''' </summary>
    Private _pageWidth As Integer = 850
    Public Property PageWidth() As Integer
        Get
            Return _pageWidth
        End Get
        Set(ByVal value As Integer)
            _pageWidth = value
        End Set
    End Property
    Private _pageHeight As Integer = 1100
    Public Property PageHeight() As Integer
        Get
            Return _pageHeight
        End Get
        Set(ByVal value As Integer)
            _pageHeight = value
        End Set
    End Property
    Private _pageInsideWidth As Integer
    Public Property PageInsideWidth() As Integer
        Get
            Return _pageInsideWidth
        End Get
        Set(ByVal value As Integer)
            _pageInsideWidth = value
        End Set
    End Property
    Private _pageInsideHeight As Integer
    Public Property PageInsideHeight() As Integer
        Get
            Return _pageInsideHeight
        End Get
        Set(ByVal value As Integer)
            _pageInsideHeight = value
        End Set
    End Property
    Private _myHeader As New Header
    Public Property MyHeader() As Header
        Get
            Return _myHeader
        End Get
        Set(ByVal value As Header)
            _myHeader = value
        End Set
    End Property
    Private _myFooter As New Footer
    Public Property MyFooter() As Footer
        Get
            Return _myFooter
        End Get
        Set(ByVal value As Footer)
            _myFooter = value
        End Set
    End Property
    Private _backgroundImage As Image
    Public Property BackgroundImage() As Image
        Get
            Return _backgroundImage
        End Get
        Set(ByVal value As Image)
            _backgroundImage = value
        End Set
    End Property
    Private _backgroundStretch As Integer
    Public Property BackgroundStretch() As Integer
        Get
            Return _backgroundStretch
        End Get
        Set(ByVal value As Integer)
            _backgroundStretch = value
        End Set
    End Property
    ''' <summary>
    ''' The four background settings are copied onto each Page as AddNewPage creates it, so
    ''' assigning new values later leaves pages already built unchanged.
    ''' </summary>
    Private _backgroundFirstPageOnly As Boolean = True
    Public Property BackgroundFirstPageOnly() As Boolean
        Get
            Return _backgroundFirstPageOnly
        End Get
        Set(ByVal value As Boolean)
            _backgroundFirstPageOnly = value
        End Set
    End Property
    Private _backgroundVisible As Boolean = True
    Public Property BackgroundVisible() As Boolean
        Get
            Return _backgroundVisible
        End Get
        Set(ByVal value As Boolean)
            _backgroundVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Dimensions below 200 fall back to 850 by 1100, and landscape swaps width and height before
    ''' the inside area is derived from the margins. Example: landscape 850 by 1100 with margins of
    ''' 100 gives PageWidth 1100, PageHeight 850, PageInsideLeft 100, PageInsideRight 1000,
    ''' PageInsideWidth 900 and PageInsideHeight 650. Pages and the header and footer templates read
    ''' these values when they are created, so dimensions must be set first.
    ''' </summary>
    Public Sub SetPageDimensions(ByVal landscape As Boolean, ByVal width As Integer, ByVal height As Integer)
        If width < 200 Then width = 850 'Defined dimensions
        If height < 200 Then height = 1100
        If landscape = True Then
            PageWidth = height : PageHeight = width
        Else
            PageWidth = width : PageHeight = height
        End If
        PageInsideLeft = PrintSettings.MarginsLeft
        PageInsideRight = PageWidth - PrintSettings.MarginsRight
        PageInsideTop = PrintSettings.MarginsTop
        PageInsideWidth = PageWidth - PageInsideLeft - PrintSettings.MarginsRight
        PageInsideHeight = PageHeight - PageInsideTop - PrintSettings.MarginsBottom
    End Sub


    ''' <summary>
    ''' Dispatches a section to the layout for its type; any other type is ignored. m_currentPage is
    ''' assigned only by AddNewPage, so at least one page must exist before the first call.
    ''' Resetting m_currentPageIndex to the last page gives TwoColumnLayout its rollback starting
    ''' point.
    ''' </summary>
    Public Sub AddDisplaySectionToPages(ByVal displaySection As DisplaySection)
        If displaySection Is Nothing Then Throw New ArgumentNullException("displaySection")
        m_currentPageIndex = Pages.Count - 1 'Always set the current page index
        Select Case displaySection.SectionType
            Case Enumerations.SectionTypeEnumeration.OneColumn
                OneColumnLayout(displaySection)
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                TwoColumnLayout(displaySection)
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                AutoColumnLayout(displaySection)
        End Select
    End Sub
    ''' <summary>
    ''' Places a section with no elements as a fixed 50-unit block. Every column gets that height,
    ''' the segment is finished, and the page's vertical position advances by the segment height.
    ''' The 50 also counts in AddNewSectionSegment's fit check, so an empty section can still force
    ''' a new page.
    ''' </summary>
    Private Sub AddEmptySection(ByVal displaySection As DisplaySection)
        Dim adjustedHeight As Integer = 50
        AddNewSectionSegment(displaySection, adjustedHeight)
        For Each contentColumn As PageSectionColumn In m_currentSectionSegment.Columns
            contentColumn.Height = adjustedHeight
        Next
        ' Leaves column 0 current so m_currentSectionColumn points into this section afterwards.
        m_currentSectionColumn = m_currentSectionSegment.Columns(0)
        m_currentSectionSegment.Finish()
        m_currentPage.IncrementVerticalPositioningOnAddSection(m_currentSectionSegment.Height)
    End Sub


#Region "Layout Handling"
    ''' <summary>
    ''' Flows every row of column 0 into the current section segment. An element is split into
    ''' further element segments when a row does not fit, and the section into further section
    ''' segments on later pages.
    ''' </summary>
    Private Sub OneColumnLayout(ByVal displaySection As DisplaySection)
        ' A section that asks to begin on a new page forces one only when the current page already
        ' holds segments, so an empty current page is used rather than skipped.
        If displaySection.BeginOnNewPage = True Then
            If m_currentPage.SectionSegments.Count <> 0 Then
                AddNewPage()
            End If
        End If
        Dim contentColumn1 As DisplayColumn = displaySection.Columns(0)
        If contentColumn1.Elements.Count = 0 Then
            AddEmptySection(displaySection)
            Return
        End If
        Dim elementRequiredSpace As Integer 'Amount of vertical space required for the element
        ' The segment is opened with zero content space, so only the section's padding and borders
        ' must fit on the page; the first element's fit is checked in GetNewElementSegment.
        AddNewSectionSegment(displaySection, 0)
        m_currentSectionColumn = m_currentSectionSegment.Columns(0)
        Dim elementCounter As Integer = 0
        For Each displayElement As DisplayElement In contentColumn1.Elements
            Dim elementSegment As PageElementSegment = GetNewElementSegment(displayElement, displaySection, elementCounter, 0)
            Dim rowCounter As Integer = 0
            For Each displayRow As DisplayRow In displayElement.Rows
                ' A continuation row needs its height plus the bottom padding and one border
                ' width, because the top padding and border are already placed. Example: row 20,
                ' bottom padding 5 and border 1 need 26.
                elementRequiredSpace = displayRow.Height + displayElement.Padding.Bottom + displayElement.Border.LineWidth
                If elementSegment.SpaceRemaining < elementRequiredSpace Then
                    ' At the top of a fresh page a break gains no room, so the row is added to the
                    ' existing segment even if it overflows.
                    If elementSegment.IncrementedAbsoluteTop <> m_pageInitialTop Then 'New page hasn't occurred.
                        FinishElementSegment(elementSegment)
                        ' The new segment is measured from rowCounter, the row that did not fit,
                        ' so its fit test uses that row's height.
                        elementSegment = GetNewElementSegment(displayElement, displaySection, elementCounter, rowCounter)
                    End If
                End If
                ' Records the row together with the index of the page it landed on.
                elementSegment.AddItemRow(displayRow, m_currentPage.Index)
                rowCounter += 1
            Next
            FinishElementSegment(elementSegment) 'Update the container with the available space and element listing
        Next
        FinishSectionSegment() 'Update the container column with the available space and element listing

    End Sub
    ''' <summary>
    ''' Creates an element segment in the current column. It first moves to a new section segment
    ''' when the element's first row, with full padding and both borders, does not fit. Example:
    ''' padding 5 and 5, row 20 and border 1 need 32. The old section segment is finished and the
    ''' page position advanced before AddNewSectionSegment, which adds a page itself when the page
    ''' lacks room. columnIndex picks the column of the new segment; OneColumnLayout passes
    ''' elementCounter, which stays 0.
    ''' </summary>
    Private Function GetNewElementSegment(ByVal displayElement As DisplayElement, ByVal displaySection As DisplaySection, ByVal columnIndex As Integer, ByVal rowIndex As Integer) As PageElementSegment
        'Return the element segment if it exists on a page or create a new segment if it fits
        Dim rowHeight As Integer
        ' An element with no rows needs only its padding and borders.
        If displayElement.Rows.Count > 0 Then rowHeight = displayElement.Rows(rowIndex).Height
        Dim requiredSpace As Integer = displayElement.Padding.Top + displayElement.Padding.Bottom + rowHeight + (displayElement.Border.LineWidth * 2)
        If requiredSpace > m_currentSectionColumn.SpaceRemaining Then
            ' No break at the top of a fresh page, matching the row-level check in the layouts.
            If m_currentSectionColumn.IncrementedAbsoluteTop <> m_pageInitialTop Then
                m_currentSectionSegment.Finish()
                m_currentPage.IncrementVerticalPositioningOnFinishElementSegment(m_currentSectionSegment.Height) 'Segment is always initializes new page if it doesn't fit so we need to update with page increase
                AddNewSectionSegment(displaySection, requiredSpace)
                m_currentSectionColumn = m_currentSectionSegment.Columns(columnIndex)
            End If
        End If
        Dim elementSegment As New PageElementSegment(m_currentSectionColumn, displayElement)
        m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment
    End Function
    ''' <summary>
    ''' Closes an element segment and moves the column's top down by its height, so the next element
    ''' starts below it.
    ''' </summary>
    Private Sub FinishElementSegment(ByVal elementSegment As PageElementSegment)
        elementSegment.Finish()
        m_currentSectionColumn.IncrementVerticalPositioning(elementSegment.Height)
    End Sub
    ''' <summary>
    ''' Closes the section segment and advances the page by its final height; OneColumnLayout and
    ''' AutoColumnLayout call this once at their end.
    ''' </summary>
    Private Sub FinishSectionSegment()
        m_currentSectionSegment.Finish()
        m_currentPage.IncrementVerticalPositioningOnFinishSectionSegment(m_currentSectionSegment.Height)
    End Sub
    ''' <summary>
    ''' Lays out a two-column section in two passes. The taller display column is placed first
    ''' through the m_current* fields and may span several pages. The other column is then replayed
    ''' from the page and section segment recorded before the first pass, moving forward a page each
    ''' time it runs out of room, so both columns fill the same section segments side by side.
    ''' </summary>
    Private Sub TwoColumnLayout(ByVal displaySection As DisplaySection)
        If displaySection.BeginOnNewPage = True Then
            If m_currentPage.SectionSegments.Count <> 0 Then
                AddNewPage()
            End If
        End If
        Dim elementRequiredSpace As Integer 'Amount of vertical space required for the element
        ' Only when both columns are empty does the section become the fixed-height empty block; a
        ' single empty column still takes the full path.
        If displaySection.Columns(0).Elements.Count = 0 And displaySection.Columns(1).Elements.Count = 0 Then
            AddEmptySection(displaySection)
            Return
        End If
        AddNewSectionSegment(displaySection, 0) 'Initialize for columns with content
        m_currentSectionColumn = m_currentSectionSegment.Columns(0)

        Dim initialColumnIndex As Integer
        Dim rollBackColumnIndex As Integer
        ' On equal heights, column 0 goes first.
        If displaySection.Columns(0).Height >= displaySection.Columns(1).Height Then
            initialColumnIndex = 0 : rollBackColumnIndex = 1
        Else
            initialColumnIndex = 1 : rollBackColumnIndex = 0
        End If
        m_rollbackPageIndex = m_currentPageIndex 'm_currentPageIndex reset during each layout to current for initialization of m_rollBackPageIndex
        ' Recorded before any element is placed, so the second pass starts in the same segment as
        ' the first.
        m_rollbackSectionSegmentIndex = m_currentSectionSegment.Index
        For Each displayElement As DisplayElement In displaySection.Columns(initialColumnIndex).Elements
            Dim elementSegment As PageElementSegment = GetInitialTwoColumnElementSegment(displayElement, displaySection, initialColumnIndex, 0)
            Dim rowCounter As Integer = 0
            For Each displayRow As DisplayRow In displayElement.Rows
                elementRequiredSpace = displayRow.Height + displayElement.Padding.Bottom + displayElement.Border.LineWidth
                If elementSegment.SpaceRemaining < elementRequiredSpace Then
                    If elementSegment.IncrementedAbsoluteTop <> m_pageInitialTop Then
                        FinishTwoColumnElementSegment(elementSegment)
                        elementSegment = GetNewTwoColumnElementSegment(displayElement, displaySection, initialColumnIndex, rowCounter)
                    End If
                End If
                elementSegment.AddItemRow(displayRow, m_currentPage.Index)
                rowCounter += 1
            Next
            FinishTwoColumnElementSegment(elementSegment)
        Next

        'Validate rollback variables
        If m_rollbackPageIndex < 0 Then m_rollbackPageIndex = 0 'Verify if m_rollBackPageIndex = 0 to avoid issues, these will be a result of movement back to lower pages
        ' The recorded page and segment positions are clamped into range before they index Pages
        ' and SectionSegments.
        If m_rollbackPageIndex > Pages.Count - 1 Then m_rollbackPageIndex = Pages.Count - 1
        m_rollbackPage = Pages(m_rollbackPageIndex)
        If m_rollbackSectionSegmentIndex < 0 Then m_rollbackSectionSegmentIndex = 0
        If m_rollbackSectionSegmentIndex > m_rollbackPage.SectionSegments.Count - 1 Then m_rollbackSectionSegmentIndex = m_rollbackPage.SectionSegments.Count - 1
        m_rollbackSectionSegment = m_rollbackPage.SectionSegments(m_rollbackSectionSegmentIndex)
        'Verify if m_rollbackSection has an even number of columns, if it doesn't this will cause problems
        If rollBackColumnIndex < 0 Then rollBackColumnIndex = 0
        ' The rollback column is clamped to the columns the recorded segment has; a segment with
        ' one column falls back to column 0.
        If rollBackColumnIndex > m_rollbackSectionSegment.Columns.Count - 1 Then rollBackColumnIndex = m_rollbackSectionSegment.Columns.Count - 1
        m_rollbackSectionColumn = m_rollbackSectionSegment.Columns(rollBackColumnIndex)
        'Rollback
        Dim contentColumnIndex As Integer = 0
        ' Second pass: elements of the remaining display column fill the rollback column, which
        ' keeps its own top and space through FinishRollbackElementSegment.
        For Each displayElement As DisplayElement In displaySection.Columns(rollBackColumnIndex).Elements
            Dim elementSegment As PageElementSegment = GetNewTwoColumnRollBackElementSegment(displayElement, rollBackColumnIndex, 0)
            Dim rowCounter As Integer = 0
            For Each displayRow As DisplayRow In displayElement.Rows
                elementRequiredSpace = displayRow.Height + displayElement.Padding.Bottom + displayElement.Border.LineWidth
                ' Unlike the first pass, this has no top-of-page check. Whenever a row does not
                ' fit, the rollback segment is finished and GetNewTwoColumnRollBackElementSegment
                ' moves on to the next page, staying on the last page when none follows.
                If elementSegment.SpaceRemaining < elementRequiredSpace Then
                    FinishRollbackElementSegment(elementSegment)
                    m_rollbackSectionSegment.Finish()
                    elementSegment = GetNewTwoColumnRollBackElementSegment(displayElement, rollBackColumnIndex, rowCounter)
                End If
                ' Rows are tagged with the rollback page's index, not the current page's.
                elementSegment.AddItemRow(displayRow, m_rollbackPage.Index)
                rowCounter += 1
            Next
            FinishRollbackElementSegment(elementSegment) 'Update the container with the available space and element listing
            ' Finish runs again after each element, following the column height update made in
            ' FinishRollbackElementSegment.
            m_rollbackSectionSegment.Finish()
            contentColumnIndex += 1
        Next

        ' Closes the segment where the first pass ended and advances the current page, so the next
        ' section begins below it.
        FinishTwoColumnSectionSegment() 'Update the container column with the available space and element listing
    End Sub
    Private Sub FinishTwoColumnElementSegment(ByVal elementSegment As PageElementSegment)
        elementSegment.Finish()
        'Update active column for page wide increment as the container column above still has space for at least one element
        m_currentSectionColumn.IncrementVerticalPositioning(elementSegment.Height)
    End Sub
    Private Sub FinishTwoColumnSectionSegment()
        m_currentSectionSegment.Finish()
        m_currentPage.IncrementVerticalPositioningOnFinishSectionSegment(m_currentSectionSegment.Height)
    End Sub
    ''' <summary>
    ''' Updates the rollback column directly: its top moves down, its hard and soft space shrink by
    ''' the element height, and RollbackHeight accumulates. The column's Height grows to
    ''' RollbackHeight once the second column is the longer one there. Example: with Height 300 and
    ''' RollbackHeight 280, a 40-unit element makes RollbackHeight 320, and Height becomes 320.
    ''' </summary>
    Private Sub FinishRollbackElementSegment(ByVal elementSegment As PageElementSegment)
        elementSegment.Finish()
        'Update active rollback column as it will have changed
        m_rollbackSectionColumn.CurrentTop += elementSegment.Height : m_rollbackSectionColumn.SpaceRemaining -= elementSegment.Height
        m_rollbackSectionColumn.SoftSpaceRemaining -= elementSegment.Height : m_rollbackSectionColumn.RollbackHeight += elementSegment.Height
        If m_rollbackSectionColumn.RollbackHeight > m_rollbackSectionColumn.Height Then m_rollbackSectionColumn.Height = m_rollbackSectionColumn.RollbackHeight
    End Sub

    ''' <summary>
    ''' Applies the same fit test as GetNewElementSegment to the first segment of each element in
    ''' the first pass. Before it leaves a column whose Height is still 0, it sets that Height to
    ''' the space the column has left, so the column has a height when the segment is finished.
    ''' </summary>
    Private Function GetInitialTwoColumnElementSegment(ByVal displayElement As DisplayElement, ByVal displaySection As DisplaySection, ByVal columnIndex As Integer, ByVal rowIndex As Integer) As PageElementSegment
        Dim rowHeight As Integer
        If displayElement.Rows.Count > 0 Then rowHeight = displayElement.Rows(rowIndex).Height
        Dim requiredSpace As Integer = displayElement.Padding.Top + displayElement.Padding.Bottom + rowHeight + (displayElement.Border.LineWidth * 2)
        If requiredSpace > m_currentSectionColumn.SpaceRemaining Then
            If m_currentSectionColumn.IncrementedAbsoluteTop <> m_pageInitialTop Then
                If m_currentSectionColumn.Height = 0 Then
                    'Set column height here
                    m_currentSectionColumn.Height = m_currentSectionColumn.SpaceRemaining
                End If
                m_currentSectionSegment.Finish()
                m_currentPage.IncrementVerticalPositioningOnFinishElementSegment(m_currentSectionSegment.Height) 'Segment is always initializes new page if it doesn't fit so we need to update with page increase
                AddNewSectionSegment(displaySection, requiredSpace)
            End If
        End If
        ' The column is selected again from the current segment on every call, because
        ' AddNewSectionSegment may have replaced the segment.
        m_currentSectionColumn = m_currentSectionSegment.Columns(columnIndex) 'Incase it is different
        Dim elementSegment As New PageElementSegment(m_currentSectionColumn, displayElement)
        m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment
    End Function
    ''' <summary>
    ''' Creates the continuation segments for an element split in the first pass; it works like
    ''' GetInitialTwoColumnElementSegment except that it never sets the column Height.
    ''' </summary>
    Private Function GetNewTwoColumnElementSegment(ByVal displayElement As DisplayElement, ByVal displaySection As DisplaySection, ByVal columnIndex As Integer, ByVal rowIndex As Integer) As PageElementSegment
        Dim rowHeight As Integer
        If displayElement.Rows.Count > 0 Then rowHeight = displayElement.Rows(rowIndex).Height
        Dim requiredSpace As Integer = displayElement.Padding.Top + displayElement.Padding.Bottom + rowHeight + (displayElement.Border.LineWidth * 2)
        If requiredSpace > m_currentSectionColumn.SpaceRemaining Then
            If m_currentSectionColumn.IncrementedAbsoluteTop <> m_pageInitialTop Then
                m_currentSectionSegment.Finish()
                m_currentPage.IncrementVerticalPositioningOnFinishElementSegment(m_currentSectionSegment.Height) 'Segment is always initializes new page if it doesn't fit so we need to update with page increase
                AddNewSectionSegment(displaySection, requiredSpace)
            End If
        End If
        m_currentSectionColumn = m_currentSectionSegment.Columns(columnIndex) 'Incase it is different
        Dim elementSegment As New PageElementSegment(m_currentSectionColumn, displayElement)
        m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment
    End Function
    ''' <summary>
    ''' Creates an element segment in the rollback column. When the element's first row, with full
    ''' padding and borders, does not fit, the rollback moves to the next page and reuses the same
    ''' segment position and column there, with each index clamped. On the last page it stays in
    ''' place and adds the segment to the same column.
    ''' </summary>
    Private Function GetNewTwoColumnRollBackElementSegment(ByVal displayElement As DisplayElement, ByVal columnIndex As Integer, ByVal rowIndex As Integer) As PageElementSegment
        Dim rowHeight As Integer
        If displayElement.Rows.Count > 0 Then rowHeight = displayElement.Rows(rowIndex).Height
        Dim requiredSpace As Integer = displayElement.Padding.Top + displayElement.Padding.Bottom + rowHeight + (displayElement.Border.LineWidth * 2)
        If requiredSpace > m_rollbackSectionColumn.SpaceRemaining Then
            m_rollbackSectionSegment.Finish()
            m_rollbackPageIndex += 1
            If m_rollbackPageIndex < 0 Then m_rollbackPageIndex = 0 'Should not be less than 0
            If m_rollbackPageIndex > Pages.Count - 1 Then m_rollbackPageIndex = Pages.Count - 1
            m_rollbackPage = Pages(m_rollbackPageIndex)
            'Validate rollback variables
            If m_rollbackSectionSegmentIndex < 0 Then m_rollbackSectionSegmentIndex = 0 'Should not be less than 0
            If m_rollbackSectionSegmentIndex > m_rollbackPage.SectionSegments.Count - 1 Then m_rollbackSectionSegmentIndex = m_rollbackPage.SectionSegments.Count - 1
            m_rollbackSectionSegment = m_rollbackPage.SectionSegments(m_rollbackSectionSegmentIndex)
            'Verify if m_rollbackSection has an even number of columns, if it doesn't this will cause problems
            If columnIndex < 0 Then columnIndex = 0 'Should not be less than 0
            If columnIndex > 1 Then columnIndex = 1
            m_rollbackSectionColumn = m_rollbackSectionSegment.Columns(columnIndex)
        End If
        Dim elementSegment As New PageElementSegment(m_rollbackSectionColumn, displayElement)
        m_rollbackSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment
    End Function

    ''' <summary>
    ''' Flows one display column into the two page columns of each section segment: column 0 fills
    ''' first, then column 1, then column 0 of a new section segment. Breaks are measured against
    ''' SoftSpaceRemaining, which SetColumnSoftSpaceRemaining lowers when the content is short
    ''' enough to balance across both columns. remainingContentHeight drops by each finished element
    ''' segment's height, so balancing on a later page counts only the content still to place.
    ''' </summary>
    Private Sub AutoColumnLayout(ByVal displaySection As DisplaySection)
        If displaySection.BeginOnNewPage = True Then
            If m_currentPage.SectionSegments.Count <> 0 Then
                AddNewPage()
            End If
        End If
        Dim requiredSpace As Integer 'Amount of vertical space required for the element
        Dim contentColumn1 As DisplayColumn = displaySection.Columns(0)
        If contentColumn1.Elements.Count = 0 Then
            AddEmptySection(displaySection)
            Return
        End If

        AddNewSectionSegment(displaySection, 0) 'Initialize for columns with content
        m_currentSectionColumnIndex = 0
        m_currentSectionColumn = m_currentSectionSegment.Columns(m_currentSectionColumnIndex)
        'Create Set ColumnHeight
        Dim remainingContentHeight As Integer = contentColumn1.Height
        ' Content is balanced only when it is shorter than two full columns. Example: with
        ' MaxHeight 500, content of 600 is balanced, while content of 1200 fills column 0 up to
        ' its normal limit.
        If remainingContentHeight < (m_currentSectionColumn.MaxHeight * 2) Then
            SetColumnSoftSpaceRemaining(remainingContentHeight)
        End If

        For Each displayElement As DisplayElement In contentColumn1.Elements
            Dim elementSegment As PageElementSegment = GetNewAutoElementSegment(displayElement, displaySection, remainingContentHeight, 0)
            Dim rowCounter As Integer = 0
            For Each displayRow As DisplayRow In displayElement.Rows
                requiredSpace = displayRow.Height + displayElement.Padding.Bottom + displayElement.Border.LineWidth
                ' Soft space, not hard space, decides the break, so the balanced limit is what
                ' splits elements between the columns.
                If elementSegment.SoftSpaceRemaining < requiredSpace Then
                    If elementSegment.IncrementedAbsoluteTop <> m_pageInitialTop Then
                        FinishElementSegment(elementSegment)
                        remainingContentHeight -= elementSegment.Height
                        elementSegment = GetNewAutoElementSegment(displayElement, displaySection, remainingContentHeight, rowCounter)
                    End If
                End If
                elementSegment.AddItemRow(displayRow, m_currentPage.Index)
                rowCounter += 1
            Next
            FinishElementSegment(elementSegment) 'Update the container with the available space and element listing
            remainingContentHeight -= elementSegment.Height
            rowCounter += 1
        Next
        FinishSectionSegment() 'Update the container column with the available space and element listing
    End Sub
    ''' <summary>
    ''' When the element's first row does not fit the soft space, moves from column 0 to column 1 of
    ''' the same segment, or from column 1 to column 0 of a new section segment. A new segment is
    ''' balanced again using the content height still remaining. No move happens at the top of a
    ''' fresh page.
    ''' </summary>
    Private Function GetNewAutoElementSegment(ByVal displayElement As DisplayElement, ByVal displaySection As DisplaySection,
                                              ByVal remainingContentHeight As Integer, ByVal rowIndex As Integer) As PageElementSegment

        Dim rowHeight As Integer
        If displayElement.Rows.Count > 0 Then rowHeight = displayElement.Rows(rowIndex).Height
        Dim requiredSpace As Integer = displayElement.Padding.Top + displayElement.Padding.Bottom + rowHeight + (displayElement.Border.LineWidth * 2)
        If requiredSpace > m_currentSectionColumn.SoftSpaceRemaining Then
            If m_currentSectionColumn.IncrementedAbsoluteTop <> m_pageInitialTop Then
                If m_currentSectionColumnIndex = 0 Then  'Increment column index and go to next page if 1
                    m_currentSectionColumnIndex = 1
                    m_currentSectionColumn = m_currentSectionSegment.Columns(m_currentSectionColumnIndex)
                Else
                    m_currentSectionSegment.Finish()
                    m_currentPage.IncrementVerticalPositioningOnFinishElementSegment(m_currentSectionSegment.Height) 'Segment is always initializes new page if it doesn't fit so we need to update with page increase
                    AddNewSectionSegment(displaySection, requiredSpace)
                    m_currentSectionColumnIndex = 0
                    m_currentSectionColumn = m_currentSectionSegment.Columns(m_currentSectionColumnIndex) 'Incase it is different
                    If remainingContentHeight < (m_currentSectionColumn.MaxHeight * 2) Then
                        SetColumnSoftSpaceRemaining(remainingContentHeight)
                    End If
                End If
            End If
        End If
        Dim elementSegment As New PageElementSegment(m_currentSectionColumn, displayElement)
        m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment
    End Function
    ''' <summary>
    ''' Caps column 0's soft space at half the remaining content plus 50, or at its real space when
    ''' that is smaller. Example: 600 remaining gives a half of 300 and a cap of 350 when the column
    ''' has more than 350 left; with 320 left, the soft space is 320. Integer division drops odd
    ''' units, so 601 also gives a half of 300.
    ''' </summary>
    Private Sub SetColumnSoftSpaceRemaining(ByVal remainingContentHeight As Integer)
        Dim halfHeight As Integer = remainingContentHeight \ 2
        Dim contentColumnTemp As PageSectionColumn = m_currentSectionSegment.Columns(0)
        If contentColumnTemp.SpaceRemaining > halfHeight + 50 Then
            contentColumnTemp.SoftSpaceRemaining = halfHeight + 50
        Else
            contentColumnTemp.SoftSpaceRemaining = contentColumnTemp.SpaceRemaining
        End If
    End Sub


    ''' <summary>
    ''' Opens a section segment on the current page, or on a new page when the requested content
    ''' space plus the section's padding and both borders exceeds the page's remaining space.
    ''' Example: content 32, padding 10 and 10 and border 1 need 54. The segment's Index is its
    ''' position in the page's list, which TwoColumnLayout records for the rollback.
    ''' </summary>
    Private Sub AddNewSectionSegment(ByVal displaySection As DisplaySection, ByVal requiredSpace As Integer)
        requiredSpace += displaySection.Padding.Top + displaySection.Padding.Bottom + (displaySection.Border.LineWidth * 2)
        If requiredSpace > m_currentPage.SpaceRemaining Then
            AddNewPage()
        End If
        Dim sectionSegment As New PageSectionSegment(m_currentPage, displaySection)
        m_currentPage.SectionSegments.Add(sectionSegment)
        sectionSegment.Index = m_currentPage.SectionSegments.Count - 1
        m_currentSectionSegment = sectionSegment
    End Sub
#End Region

    ''' <summary>
    ''' Builds the next page from the current dimensions and print settings, copies the background
    ''' settings, and attaches header and footer clones, or Nothing, before making the page current.
    ''' Example: with StartPage 2, the first page (Pages.Count 0, page number 1) gets no header, and
    ''' the second page gets a clone.
    ''' </summary>
    Public Sub AddNewPage()
        Dim pageNumber As Integer = Pages.Count + 1 'Page number starts with 1
        Dim currentPage As New Page(PageInsideWidth, PageInsideHeight, PageInsideLeft, PageInsideTop, PageWidth, PageHeight, PrintSettings.PrintableAreaLeft, PrintSettings.PrintableAreaTop, PrintSettings.PrintableAreaWidth, PrintSettings.PrintableAreaHeight, pageNumber)
        currentPage.BackgroundImage = BackgroundImage
        currentPage.BackgroundStretch = BackgroundStretch
        currentPage.BackgroundFirstPageOnly = BackgroundFirstPageOnly
        currentPage.BackgroundVisible = BackgroundVisible
        If MyHeaderProperties.StartPage <= Pages.Count + 1 Then
            currentPage.AddHeader(DirectCast(MyHeader.Clone, Header))
        Else
            currentPage.AddHeader(Nothing)
        End If
        If MyFooterProperties.StartPage <= Pages.Count + 1 Then
            currentPage.AddFooter(DirectCast(MyFooter.Clone, Footer))
        Else
            currentPage.AddFooter(Nothing)
        End If
        ' Runs after the header and footer are attached, and m_pageInitialTop is read from
        ' InitialTop only after this.
        currentPage.SetInitialVerticalPositioning()

        ' Index is assigned before Add, so it equals the page's position in Pages.
        currentPage.Index = Pages.Count
        Pages.Add(currentPage)
        m_pageInitialTop = currentPage.InitialTop
        m_currentPage = currentPage
        m_currentPageIndex = Pages.Count - 1
    End Sub
    ''' <summary>
    ''' Builds the header template at the top of the inside area; AddNewPage attaches clones of it,
    ''' so it must be built before pages are added.
    ''' </summary>
    Public Sub ConstructHeader(ByVal headerProperties As HeaderProperties)
        MyHeader.Build(PageInsideLeft, PageInsideTop, PageInsideWidth, headerProperties, FilePath, FileName)
    End Sub
    Public Sub ConstructFooter(ByVal footerProperties As FooterProperties)
        ' The footer is anchored at the bottom edge of the inside area, PageInsideTop plus
        ' PageInsideHeight.
        MyFooter.Build(PageInsideLeft, PageInsideTop + PageInsideHeight, PageInsideWidth, footerProperties, FilePath, FileName)
    End Sub

    Public Sub Close()
        ' Empties the page collection; the header and footer templates remain until Dispose.
        Pages.Clear()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Disposes the header and footer templates on the first call only; disposedValue makes later
    ''' calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _myHeader.Dispose()
                _myFooter.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
