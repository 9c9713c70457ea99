' Lays out and paints one page header made of an optional picture, six text labels in two rows of
' three and an optional rule line. Build must run first: it stores the inner page geometry and
' page-count offset, fills the labels, measures them and sets Height. SetPageNumber then rewrites
' the labels for a given page, and Draw paints whatever Build left visible. Dispose and Clone both
' act on the three component fields, which Build refills in place rather than replacing.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class Header
Implements IDisposable
Implements ICloneable

#Region "Private Properties"
    Private m_labels As XLabelCollection = New XLabelCollection
    Private m_myLine As XLine = New XLine
    Private m_visible As Boolean
    Private m_picture As XPicture = New XPicture
    ''' <summary>
    ''' Page offset copied from CountFromPage in Build and added by SetPageNumber, so it is only
    ''' meaningful after Build has run.
    ''' </summary>
    Private m_startPageCountFrom As Integer
    Private m_innerPageWidth As Integer
    Private m_innerPageLeft As Integer
#End Region

#Region "Public Properties"
    Public Property Height() As Integer
    Public Property StartPage() As Integer
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Mutates myProperties as a side effect by writing HasFileTag back into it; callers should not
    ''' pass a shared settings object they expect to stay unchanged.
    ''' </summary>
    Public Sub Build(ByVal innerPageLeft As Integer, ByVal innerPageTop As Integer, ByVal innerPageWidth As Integer, ByVal myProperties As HeaderProperties, ByVal myFilepath As String, ByVal myFileName As String)
        If myProperties Is Nothing Then Throw New ArgumentNullException("myProperties")

        m_innerPageWidth = innerPageWidth
        m_innerPageLeft = innerPageLeft
        m_startPageCountFrom = myProperties.CountFromPage

        If myProperties.Visible = False Then
            ' A hidden header takes no vertical space; m_visible also makes Draw skip every
            ' component, so old labels from an earlier Build are never painted.
            Me.Height = 0
            m_visible = False
        Else
            m_visible = True

            'Build the object
            '----------------
            Dim PictureHasContent As Boolean = False
            Dim pictureWidth As Integer
            Dim pictureHeight As Integer

            If myProperties.Picture.PictureVisible Then

                If myProperties.Picture.Image IsNot Nothing Then
                    m_picture.Visible = True
                    m_picture.Image = ImageUtilities.GetClonedImage(myProperties.Picture.Image)

                    PictureHasContent = True
                    m_picture.Height = myProperties.Picture.FrameHeight
                    ' Keeps the image aspect ratio at the frame height: a 400x200 image with
                    ' FrameHeight 50 gives 400 / 200 * 50 = 100, rounded when stored as the width.
                    m_picture.Width = m_picture.Image.Width / m_picture.Image.Height * myProperties.Picture.FrameHeight
                    pictureWidth = m_picture.Width
                    ' Two extra units below the picture are counted in the header height, e.g.
                    ' frame 50 gives pictureHeight 52.
                    pictureHeight = m_picture.Height + 2

                    'Align the picture and decide where to put the text
                    m_picture.Top = innerPageTop
                    Select Case myProperties.Picture.PictureAlign
                        Case AlignmentEnumeration.Left
                            m_picture.Alignment = "Left"
                            m_picture.Left = innerPageLeft
                        Case AlignmentEnumeration.Right
                            m_picture.Alignment = "Right"
                            m_picture.Left = innerPageLeft + innerPageWidth - pictureWidth
                        Case AlignmentEnumeration.Center
                            m_picture.Alignment = "Center"
                            ' Centres with integer division: innerPageLeft 50, innerPageWidth 500,
                            ' pictureWidth 100 gives 50 + 250 - 50 = 250.
                            m_picture.Left = innerPageLeft + (innerPageWidth \ 2) - (pictureWidth \ 2)
                    End Select
                Else
                    m_picture.Visible = False
                End If
            Else
                m_picture.Visible = False
            End If

            'Take theSpecialText properties and build the corresponding labels
            'Every time we add a label to the collection, only the text, font, color and alignment properties are
            'set (the font and color attached to every header or footer label). Spacing and linebreaking is taken care of in hte
            'next step

            'Place the xlabel objects in the collection
            m_labels.Clear()
            Dim myLabel As XLabel
            ' These flags come from the raw field text, before date and file-name insertion, so a
            ' row whose fields are all empty gets zero depth.
            Dim firstLineTextWasProvided As Boolean = False
            Dim secondLineTextWasProvided As Boolean = False

            ' Labels 0 to 2 form the first row and 3 to 5 the second, each row ordered near,
            ' centre, far; later steps index m_labels by these positions, so the order must not
            ' change.
            For k = 0 To 5
                myLabel = New XLabel
                myLabel.Font = New Font(myProperties.Fields.FieldFont.Name, myProperties.Fields.FieldFont.Size, myProperties.Fields.FieldFont.Style)
                myLabel.Color = myProperties.Fields.FieldColor

                Select Case k
                    Case 0
                        myLabel.Text = myProperties.Fields.Field1
                        myLabel.Alignment = StringAlignment.Near
                        If Not myLabel.Text = String.Empty Then firstLineTextWasProvided = True
                    Case 1
                        myLabel.Text = myProperties.Fields.Field2
                        myLabel.Alignment = StringAlignment.Center
                        If Not myLabel.Text = String.Empty Then firstLineTextWasProvided = True
                    Case 2
                        myLabel.Text = myProperties.Fields.Field3
                        myLabel.Alignment = StringAlignment.Far
                        If Not myLabel.Text = String.Empty Then firstLineTextWasProvided = True
                    Case 3
                        myLabel.Text = myProperties.Fields.Field4
                        myLabel.Alignment = StringAlignment.Near
                        If Not myLabel.Text = String.Empty Then secondLineTextWasProvided = True
                    Case 4
                        myLabel.Text = myProperties.Fields.Field5
                        myLabel.Alignment = StringAlignment.Center
                        If Not myLabel.Text = String.Empty Then secondLineTextWasProvided = True
                    Case 5
                        myLabel.Text = myProperties.Fields.Field6
                        myLabel.Alignment = StringAlignment.Far
                        If Not myLabel.Text = String.Empty Then secondLineTextWasProvided = True
                End Select

                m_labels.Add(myLabel)
            Next

            StringUtilities.InsertDate(m_labels)
            ' The file-name insertion runs only when a file tag was found, and the result is
            ' stored back for callers to read.
            myProperties.HasFileTag = StringUtilities.HasFileTag(m_labels)
            If myProperties.HasFileTag Then StringUtilities.InsertFileName(myFilepath, myFileName, m_labels)

            'Adjust the spacing
            '------------------
            Dim labelHeight As Integer = StringUtilities.GetSingleLineStringHeight("A", m_labels(0).Font)

            Dim firstLineDepth As Integer = 0
            Dim secondLineDepth As Integer = 0

            Dim extraDepth As Integer = 0

            If firstLineTextWasProvided Then firstLineDepth = labelHeight
            If secondLineTextWasProvided Then secondLineDepth = labelHeight

            For Each myLabel In m_labels
                'Get the width of the text in its specific font and set the label's width.
                myLabel.Width = StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font)
            Next

            'Logic: compare the width of labels. If the width of the first and third label exceed the innerPageWidth minus the visual text's space, 
            'then place into two lines and increase the extraDepth
            If PictureHasContent = True Then
                ' With a left picture, a row fits beside it only if its near label is empty, its
                ' far label fits in the width left over, and half its centre label fits in half
                ' the page minus the picture. If the first row does not fit, both row depths are
                ' added so the whole text block drops; if only the second row fails, one row depth
                ' is added.
                If myProperties.Picture.PictureAlign = AlignmentEnumeration.Left Then
                    'FIRST LINE
                    If (m_labels(0).Text = String.Empty AndAlso m_labels(2).Width <= innerPageWidth - pictureWidth) AndAlso m_labels(1).Width / 2 <= (innerPageWidth / 2) - pictureWidth Then
                        'SECOND LINE
                        If (m_labels(3).Text = String.Empty AndAlso m_labels(5).Width <= innerPageWidth - pictureWidth) AndAlso m_labels(4).Width / 2 <= (innerPageWidth / 2) - pictureWidth Then
                            'Then we don't increment the extraDepth
                        Else
                            'Then we set the extraDepth to equal 1 line of depth
                            extraDepth = extraDepth + secondLineDepth
                        End If
                    Else
                        'Then we add the depth of both lines
                        extraDepth = extraDepth + firstLineDepth + secondLineDepth
                    End If
                End If

                ' With a centred picture, a row fits only if its centre label is empty and each
                ' side label fits in half the page minus half the picture.
                If myProperties.Picture.PictureAlign = AlignmentEnumeration.Center Then
                    'FIRST LINE
                    If (m_labels(1).Text = String.Empty AndAlso m_labels(0).Width <= (innerPageWidth / 2) - (pictureWidth / 2)) AndAlso m_labels(2).Width <= (innerPageWidth / 2) - (pictureWidth / 2) Then
                        'SECOND LINE
                        If (m_labels(4).Text = String.Empty AndAlso m_labels(3).Width <= (innerPageWidth / 2) - (pictureWidth / 2)) AndAlso m_labels(5).Width <= (innerPageWidth / 2) - (pictureWidth / 2) Then
                            'Then we don't increment the extraDepth
                        Else
                            'Then we set the extraDepth to equal 1 line of depth
                            extraDepth = extraDepth + secondLineDepth
                        End If
                    Else
                        'Then we add the depth of both lines
                        extraDepth = extraDepth + firstLineDepth + secondLineDepth
                    End If
                End If

                ' Mirror of the left case: the far label must be empty and the near label must fit
                ' beside the picture.
                If myProperties.Picture.PictureAlign = AlignmentEnumeration.Right Then
                    'FIRST LINE
                    If (m_labels(2).Text = String.Empty AndAlso m_labels(0).Width <= innerPageWidth - pictureWidth) AndAlso m_labels(1).Width / 2 <= (innerPageWidth / 2) - pictureWidth Then
                        'SECOND LINE
                        If (m_labels(5).Text = String.Empty AndAlso m_labels(3).Width <= innerPageWidth - pictureWidth) AndAlso m_labels(4).Width / 2 <= (innerPageWidth / 2) - pictureWidth Then
                            'Then we don't increment the extraDepth
                        Else
                            'Then we set the extraDepth to equal 1 line of depth
                            extraDepth = extraDepth + secondLineDepth
                        End If
                    Else
                        'Then we add the depth of both lines
                        extraDepth = extraDepth + firstLineDepth + secondLineDepth
                    End If
                End If

            End If

            Dim labelTop As Integer
            Dim labelTop2 As Integer
            Dim totalHeight As Integer

            If PictureHasContent = False Then
                labelTop = innerPageTop
                labelTop2 = labelTop + firstLineDepth
                totalHeight = firstLineDepth + secondLineDepth
            Else
                'Compare the text height to picture height
                If pictureHeight < firstLineDepth + secondLineDepth Then
                    labelTop = innerPageTop
                    labelTop2 = labelTop + firstLineDepth
                    totalHeight = firstLineDepth + secondLineDepth
                Else
                    ' Text is bottom-aligned with the picture: pictureHeight 52 and two 15-unit
                    ' rows give labelTop = innerPageTop + 22, and totalHeight becomes 52.
                    labelTop = innerPageTop + pictureHeight - secondLineDepth - firstLineDepth
                    labelTop2 = labelTop + firstLineDepth
                    totalHeight = pictureHeight
                End If
            End If

            'Adjust the labels to account for extra space
            labelTop = labelTop + extraDepth
            labelTop2 = labelTop2 + extraDepth
            ' extraDepth moves both rows and grows the height: in the example above, a first row
            ' that does not fit adds 30, so labelTop becomes innerPageTop + 52, just under the
            ' picture, and totalHeight becomes 82.
            totalHeight = totalHeight + extraDepth

            ' Use the top value clues to move the Visual Text Fields into their correct positions
            Dim index As Integer = 0
            For Each myLabel In m_labels
                Select Case index
                    Case 0
                        myLabel.Left = innerPageLeft
                        myLabel.Top = labelTop
                        myLabel.Height = firstLineDepth

                    Case 1
                        ' Centres by the measured width: innerPageLeft 50, innerPageWidth 500 and
                        ' a 120-wide label give 50 + 190 = 240.
                        myLabel.Left = innerPageLeft + ((innerPageWidth - myLabel.Width) \ 2)
                        myLabel.Top = labelTop
                        myLabel.Height = firstLineDepth
                    Case 2
                        ' Right-aligns by subtracting the measured width from the inner page's
                        ' right edge.
                        myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
                        myLabel.Top = labelTop
                        myLabel.Height = firstLineDepth
                    Case 3
                        myLabel.Left = innerPageLeft
                        myLabel.Top = labelTop2
                        myLabel.Height = secondLineDepth
                    Case 4
                        myLabel.Left = innerPageLeft + ((innerPageWidth - myLabel.Width) \ 2)
                        myLabel.Top = labelTop2
                        myLabel.Height = secondLineDepth
                    Case 5
                        myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
                        myLabel.Top = labelTop2
                        myLabel.Height = secondLineDepth
                End Select

                index += 1
            Next

            'Handle the line
            '----------------
            Dim lineTop As Integer = labelTop2 + secondLineDepth

            m_myLine.Visible = myProperties.Line.Visible
            m_myLine.Width = myProperties.Line.LineWidth
            m_myLine.Color = myProperties.Line.LineColor

            m_myLine.X1 = innerPageLeft
            m_myLine.X2 = innerPageLeft + innerPageWidth
            ' Half the pen width is added so the stroke's top edge, not its centre, starts
            ' LinePadding below the text.
            m_myLine.Y1 = lineTop + m_myLine.Width / 2 + myProperties.Line.LinePadding
            m_myLine.Y2 = lineTop + m_myLine.Width / 2 + myProperties.Line.LinePadding

            Dim lineWidth As Single
            If m_myLine.Visible = True Then
                lineWidth = CSng(m_myLine.Width)
            Else
                lineWidth = 0
            End If

            ' A hidden line adds no thickness, but Padding and LinePadding are always added; the
            ' Single sum is converted back to Integer.
            totalHeight = CType(totalHeight + (lineWidth + myProperties.Padding + myProperties.Line.LinePadding), Integer)

            Me.Height = totalHeight

        End If

    End Sub

    ''' <summary>
    ''' Needs Build to have run, since it relies on the stored labels, offset and inner page
    ''' geometry. Page 1 with CountFromPage 3 is shown as 1 + 3 - 1 = 3.
    ''' </summary>
    Public Sub SetPageNumber(ByVal pageNumber As Integer)
        Dim myPageNumber As Integer = pageNumber + m_startPageCountFrom - 1
        StringUtilities.InsertPageNumber(myPageNumber, m_labels, m_innerPageLeft, m_innerPageWidth)
    End Sub

    Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, _
                    ByVal zoom As Single, _
                    ByVal leftOffset As Integer, _
                    ByVal topOffset As Integer, _
                    ByVal stringFormat As StringFormat, _
                    ByVal toPrinter As Boolean)

        If myGraphics Is Nothing Then Throw New ArgumentNullException("myGraphics")

        ' Paint order is picture, then labels, then line, so the line is drawn over anything
        ' beneath it.
        If m_visible Then

            'Draw the picture.
            If m_picture.Visible Then m_picture.Draw(myGraphics, zoom, leftOffset, topOffset)

            'Draw the labels
            Dim myLabel As XLabel
            For Each myLabel In m_labels
                myLabel.Draw(myGraphics, leftOffset, topOffset, zoom, stringFormat, False, toPrinter)
            Next

            'Draw the line
            If m_myLine.Visible Then m_myLine.Draw(myGraphics, leftOffset, topOffset, zoom)
        End If
    End Sub

    'IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Components are released only on an explicit Dispose; the flag stops a second call from
    ''' disposing them again.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If m_labels IsNot Nothing Then m_labels.Dispose()
                If m_myLine IsNot Nothing Then m_myLine.Dispose()
                If m_picture IsNot Nothing Then m_picture.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    'ICloneable
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the value fields, then the three component references are
        ' replaced by their own clones so the copy does not hold the original's references.
        Dim c As Header = CType(MemberwiseClone(), Header)
        c.m_labels = CType(m_labels.Clone, XLabelCollection)
        c.m_myLine = CType(m_myLine.Clone, XLine)
        c.m_picture = CType(m_picture.Clone, XPicture)
        Return c
    End Function
#End Region

End Class
