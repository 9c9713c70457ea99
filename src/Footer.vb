' Lays out and paints a page footer made of up to six text fields in two rows, an optional picture
' and an optional rule line, and holds the user-editable settings that drive that layout.
' FooterProperties carries the settings, exposes them to a property grid and reads and writes them
' as XML. Footer.Build takes one FooterProperties, places every component in page coordinates and
' sets Height. SetPageNumber must follow Build because it uses the page origin and width that
' Build stores, and Draw paints whatever Build last laid out. Both classes own their component
' objects, dispose them together and replace them with clones when cloned.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Holds the laid-out footer for one page geometry. Positions are absolute page coordinates
''' computed in Build and reused by every Draw until Build runs again.
''' </summary>
Public Class Footer : Implements IDisposable, ICloneable

    ''' <summary>
    ''' After a visible Build this holds six labels. Indices 0 to 2 form the top row (left, centre,
    ''' right) and 3 to 5 the bottom row in the same order; the collision checks and placement in
    ''' Build index into it by these positions.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_myLine As New XLine
    Private m_visible As Boolean
    ''' <summary>
    ''' Picture component reused across Build calls. Every visible Build sets its Visible flag
    ''' again, so a picture that is switched off or has no image is skipped by Draw.
    ''' </summary>
    Private m_picture As New XPicture
    ''' <summary>
    ''' Copied from CountFromPage so SetPageNumber can turn a physical page index into the printed
    ''' number.
    ''' </summary>
    Private m_startPageCountFrom As Integer
    ''' <summary>
    ''' Inner page width and left edge are saved by Build for SetPageNumber, which needs them to
    ''' place the page number text after Build has finished.
    ''' </summary>
    Private m_innerPageWidth As Integer
    Private m_innerPageLeft As Integer

    ''' <summary>
    ''' Total vertical space the footer takes, in the same units as the page coordinates. It is zero
    ''' when the footer is hidden.
    ''' </summary>
    Public Property Height As Integer
    Public Property StartPage As Integer

    ' Calculates all of the necessary footer dimensions and locates each item within the footer.
    Public Sub Build(innerPageLeft As Integer, innerPageBottom As Integer, innerPageWidth As Integer, myProperties As FooterProperties, myFilePath As String, myFileName As String)
        If myProperties Is Nothing Then Throw New ArgumentNullException("myProperties")

        ' These three values are stored before the visibility test, so SetPageNumber sees the
        ' current settings even when the footer is hidden.
        m_innerPageWidth = innerPageWidth
        m_innerPageLeft = innerPageLeft
        m_startPageCountFrom = myProperties.CountFromPage

        ' A hidden footer leaves the labels, line and picture from the previous build in place.
        ' Draw skips them because m_visible is false.
        If myProperties.Visible = False Then
            'The footer is not visible so there are no dimensions to calculate
            Height = 0
            m_visible = False
        Else
            m_visible = True

            Dim hasPicture As Boolean
            Dim picWidth As Integer
            Dim picHeight As Integer
            Dim topRowContainsText As Boolean
            Dim bottomRowContainsText As Boolean

            'Create the picture footer component
            If myProperties.Picture.PictureVisible Then
                If myProperties.Picture.Image IsNot Nothing Then
                    m_picture.Visible = True
                    m_picture.Image = ImageUtilities.GetClonedImage(myProperties.Picture.Image)
                    hasPicture = True
                    m_picture.Height = myProperties.Picture.FrameHeight
                    ' Width keeps the image aspect ratio at the requested frame height. A 400 by
                    ' 200 image with FrameHeight 50 gives 400 / 200 * 50 = 100. CInt rounds to the
                    ' nearest integer, with ties going to even.
                    m_picture.Width = CInt(m_picture.Image.Width / m_picture.Image.Height * myProperties.Picture.FrameHeight)
                    picWidth = m_picture.Width
                    picHeight = m_picture.Height
                    ' Only the horizontal position is set here; the top is set later, once the row
                    ' heights are known. For a centred picture with innerPageLeft 100,
                    ' innerPageWidth 650 and picWidth 100, Left = 100 + 325 - 50 = 375.
                    Select Case myProperties.Picture.PictureAlign
                        Case AlignmentEnumeration.Left
                            m_picture.Alignment = "Left"
                            m_picture.Left = innerPageLeft
                        Case AlignmentEnumeration.Right
                            m_picture.Alignment = "Right"
                            m_picture.Left = innerPageLeft + innerPageWidth - picWidth
                        Case AlignmentEnumeration.Center
                            m_picture.Alignment = "Center"
                            m_picture.Left = innerPageLeft + (innerPageWidth \ 2) - (picWidth \ 2)
                    End Select
                Else
                    m_picture.Visible = False
                End If
            Else
                m_picture.Visible = False
            End If

            'Create the six footer Fields
            m_labels.Clear()
            For i As Integer = 0 To 5
                Dim xl As New XLabel
                ' Every label gets the same font and colour, which is why one measured height
                ' serves both rows below.
                xl.Font = New Font(myProperties.Fields.FieldFont.Name, myProperties.Fields.FieldFont.Size, myProperties.Fields.FieldFont.Style)
                xl.Color = myProperties.Fields.FieldColor
                Select Case i
                    Case 0
                        xl.Text = myProperties.Fields.Field1
                        xl.Alignment = StringAlignment.Near
                        ' Row flags come from the raw field text, before date and file name
                        ' substitution, so a field that holds only a tag still counts as text.
                        If xl.Text <> String.Empty Then
                            topRowContainsText = True
                        End If

                    Case 1
                        xl.Text = myProperties.Fields.Field2
                        xl.Alignment = StringAlignment.Center
                        If xl.Text <> String.Empty Then
                            topRowContainsText = True
                        End If

                    Case 2
                        xl.Text = myProperties.Fields.Field3
                        xl.Alignment = StringAlignment.Far
                        If xl.Text <> String.Empty Then
                            topRowContainsText = True
                        End If

                    Case 3
                        xl.Text = myProperties.Fields.Field4
                        xl.Alignment = StringAlignment.Near
                        If xl.Text <> String.Empty Then
                            bottomRowContainsText = True
                        End If

                    Case 4
                        xl.Text = myProperties.Fields.Field5
                        xl.Alignment = StringAlignment.Center
                        If xl.Text <> String.Empty Then
                            bottomRowContainsText = True
                        End If

                    Case 5
                        xl.Text = myProperties.Fields.Field6
                        xl.Alignment = StringAlignment.Far
                        If xl.Text <> String.Empty Then
                            bottomRowContainsText = True
                        End If

                End Select
                m_labels.Add(xl)
            Next

            'Insert the date
            StringUtilities.InsertDate(m_labels)

            'Insert the filename
            myProperties.HasFileTag = StringUtilities.HasFileTag(m_labels)
            If myProperties.HasFileTag Then
                StringUtilities.InsertFileName(myFilePath, myFileName, m_labels)
            End If

            'Calculate and adjust the label widths and Find the label heights
            Dim labelHeight As Integer = StringUtilities.GetSingleLineStringHeight("A", m_labels(0).Font)
            Dim topRowHeight As Integer
            Dim bottomRowHeight As Integer
            If topRowContainsText Then topRowHeight = labelHeight
            If bottomRowContainsText Then bottomRowHeight = labelHeight

            ' Widths are measured after the date and file name have been substituted, so they
            ' reflect the text that will be drawn.
            For Each xl As XLabel In m_labels
                xl.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(xl.Text, xl.Font))
            Next

            'Get the height of the label composite (line, label, labelspacing) and/or the height of the pic
            Dim innerFooterHeight As Integer
            ' When a picture is present, innerFooterHeight becomes extra space that lifts the
            ' labels above the picture. The bottom row is tested first; if it clashes with the
            ' picture, both rows move up. If the bottom row is clear, the top row is tested the
            ' same way and, if it clashes, only its height is added.
            If hasPicture Then
                'Determine if the labels (composite height) exceed the height of the picture
                If myProperties.Picture.PictureAlign = AlignmentEnumeration.Left Then
                    ' For a left picture, a row stays beside it only when its left label is empty,
                    ' its right label fits beside the picture and half its centre label fits right
                    ' of it. With innerPageWidth 650 and picWidth 100, label 3 must be empty,
                    ' label 5 at most 550 wide and label 4 at most 450 wide.
                    If Not ((m_labels(3).Text = String.Empty AndAlso m_labels(5).Width <= innerPageWidth - picWidth) AndAlso (m_labels(4).Width / 2) <= (innerPageWidth / 2 - picWidth)) Then
                        innerFooterHeight += topRowHeight + bottomRowHeight
                    ElseIf Not ((m_labels(0).Text = String.Empty AndAlso m_labels(2).Width <= innerPageWidth - picWidth) AndAlso (m_labels(1).Width / 2) <= (innerPageWidth / 2 - picWidth)) Then
                        innerFooterHeight += topRowHeight
                    End If
                End If
                ' For a centred picture, the row's centre label must be empty and each side label
                ' must fit in half the width minus half the picture. With widths 650 and 100, each
                ' side label may be at most 275 wide.
                If myProperties.Picture.PictureAlign = AlignmentEnumeration.Center Then
                    If Not ((m_labels(4).Text = String.Empty AndAlso m_labels(3).Width <= (innerPageWidth / 2 - picWidth / 2)) AndAlso m_labels(5).Width <= (innerPageWidth / 2 - picWidth / 2)) Then
                        innerFooterHeight += topRowHeight + bottomRowHeight
                    ElseIf Not ((m_labels(1).Text = String.Empty AndAlso m_labels(0).Width <= (innerPageWidth / 2 - picWidth / 2)) AndAlso m_labels(2).Width <= (innerPageWidth / 2 - picWidth / 2)) Then
                        innerFooterHeight += topRowHeight
                    End If
                End If
                ' Mirror of the left case: the row's right label must be empty, and its left and
                ' centre labels must clear the picture on their right.
                If myProperties.Picture.PictureAlign = AlignmentEnumeration.Right Then
                    If Not ((m_labels(5).Text = String.Empty AndAlso m_labels(3).Width <= innerPageWidth - picWidth) AndAlso (m_labels(4).Width / 2) <= (innerPageWidth / 2 - picWidth)) Then
                        innerFooterHeight += topRowHeight + bottomRowHeight
                    ElseIf Not ((m_labels(2).Text = String.Empty AndAlso m_labels(0).Width <= innerPageWidth - picWidth) AndAlso (m_labels(1).Width / 2) <= (innerPageWidth / 2 - picWidth)) Then
                        innerFooterHeight += topRowHeight
                    End If
                End If
            End If

            'Add the composite height of the label region and/or the picture
            Dim lineLocation As Integer
            Dim topOfPicture As Integer
            Dim labelTop As Integer
            Dim secondLabelTop As Integer
            ' lineLocation is used here as a running footer height, not a coordinate, and starts
            ' as the height of the content block. Without a picture the rows sit directly on
            ' innerPageBottom: a bottom of 1000 with two 20-high rows gives labelTop 960 and
            ' secondLabelTop 980.
            If hasPicture = False Then
                labelTop = innerPageBottom - (topRowHeight + bottomRowHeight)
                secondLabelTop = labelTop + topRowHeight
                lineLocation = topRowHeight + bottomRowHeight
            Else
                ' A picture shorter than the text block shares its top with the top row. Otherwise
                ' it is bottom-aligned to innerPageBottom, the labels start at its top, and the
                ' block height is the picture height.
                If picHeight < (topRowHeight + bottomRowHeight) Then
                    labelTop = innerPageBottom - (topRowHeight + bottomRowHeight)
                    secondLabelTop = labelTop + topRowHeight
                    topOfPicture = labelTop
                    lineLocation = topRowHeight + bottomRowHeight
                Else
                    topOfPicture = innerPageBottom - picHeight
                    labelTop = topOfPicture
                    secondLabelTop = topOfPicture + topRowHeight
                    lineLocation = picHeight
                End If
            End If
            ' The footer height is now equal to the full composite height of the
            ' labels and/or picture plus the height of the blank footer space needed
            ' to adjust the label and picture heights to the top of the blank space

            ' Set the top of the picture
            m_picture.Top = topOfPicture

            ' Adjust the empty blank top space
            labelTop -= innerFooterHeight
            ' Together with the line above, this shift moves both label rows and the running
            ' height but not the picture, whose Top was already set. Example: bottom 1000, 20-high
            ' rows, a 50-high left picture and a non-empty label 3 give innerFooterHeight 40,
            ' picture top 950, rows at 910 and 930, and a running height of 90.
            secondLabelTop -= innerFooterHeight
            lineLocation += innerFooterHeight

            ' Now all of the items are in the proper location. We also have all of the label heights and widths
            Dim labelIndex As Integer
            ' Places each label by index. Left labels sit at the inner left edge, centre labels
            ' (innerPageWidth - width) \ 2 from it, and right labels flush with the right edge.
            ' Integer division drops any odd pixel.
            For Each xl As XLabel In m_labels
                Select Case labelIndex
                    Case 0
                        xl.Left = innerPageLeft
                        xl.Top = labelTop
                        xl.Height = topRowHeight

                    Case 1
                        xl.Left = innerPageLeft + ((innerPageWidth - xl.Width) \ 2)
                        xl.Top = labelTop
                        xl.Height = topRowHeight

                    Case 2
                        xl.Left = innerPageLeft + (innerPageWidth - xl.Width)
                        xl.Top = labelTop
                        xl.Height = topRowHeight

                    Case 3
                        xl.Left = innerPageLeft
                        xl.Top = secondLabelTop
                        xl.Height = bottomRowHeight

                    Case 4
                        xl.Left = innerPageLeft + ((innerPageWidth - xl.Width) \ 2)
                        xl.Top = secondLabelTop
                        xl.Height = bottomRowHeight

                    Case 5
                        xl.Left = innerPageLeft + (innerPageWidth - xl.Width)
                        xl.Top = secondLabelTop
                        xl.Height = bottomRowHeight

                End Select
                labelIndex += 1
            Next
            ' The line is positioned from the top of the label block after the shift. Since
            ' labelTop never exceeds the picture top, the line sits above both the labels and the
            ' picture.
            Dim lineY As Integer = labelTop


            'Create the line at the top the entire width of the page
            m_myLine.Visible = myProperties.Line.Visible
            m_myLine.Width = myProperties.Line.LineWidth
            m_myLine.Color = myProperties.Line.LineColor
            m_myLine.X1 = innerPageLeft
            m_myLine.X2 = innerPageLeft + innerPageWidth
            ' Y is the line's centre, set half its width plus the padding above the label block.
            ' LineWidth 2, LinePadding 10 and labelTop 910 give 910 - (1 + 10) = 899. Y1 equals
            ' Y2, so the line runs horizontally across the inner page width.
            m_myLine.Y1 = CInt(lineY - (m_myLine.Width / 2 + myProperties.Line.LinePadding))
            m_myLine.Y2 = CInt(lineY - (m_myLine.Width / 2 + myProperties.Line.LinePadding))

            'Save the space needed for the line 
            Dim lineSpace As Single
            ' A hidden line adds no width, but its padding is still added to the height in the
            ' next step.
            If m_myLine.Visible Then lineSpace = m_myLine.Width Else lineSpace = 0

            'Get total footer height
            lineLocation = CInt(lineLocation + (lineSpace + myProperties.Padding + myProperties.Line.LinePadding))

            ' The final height is the content block plus line width, footer padding and line
            ' padding. Continuing the example: 90 + 2 + 5 + 10 = 107.
            Height = lineLocation
        End If

    End Sub

    ''' <summary>
    ''' Turns the page index into the printed number: with CountFromPage 5, page 1 prints as 5 and
    ''' page 3 as 7. It uses m_labels and the page geometry stored by Build, so call it after Build
    ''' for each page.
    ''' </summary>
    Public Sub SetPageNumber(pageNumber As Integer)
        Dim myPage As Integer = pageNumber + m_startPageCountFrom - 1
        StringUtilities.InsertPageNumber(myPage, m_labels, m_innerPageLeft, m_innerPageWidth)
    End Sub

    ''' <summary>
    ''' Paints the picture, then the labels, then the line, so later items are drawn over earlier
    ''' ones where they overlap. The picture takes zoom before the offsets, while labels and line
    ''' take the offsets first. Nothing is drawn when the last Build found the footer hidden.
    ''' </summary>
    Public Sub Draw(myGraphics As Graphics, zoom As Single, leftOffset As Integer, topOffset As Integer, stringFormat As StringFormat, toPrinter As Boolean)
        If myGraphics Is Nothing Then Throw New ArgumentNullException("myGraphics")

        'Draw the footer
        If m_visible = True Then
            If m_picture.Visible Then m_picture.Draw(myGraphics, zoom, leftOffset, topOffset)
            For Each xl As XLabel In m_labels
                xl.Draw(myGraphics, leftOffset, topOffset, zoom, stringFormat, False, toPrinter)
            Next
            If m_myLine.Visible Then m_myLine.Draw(myGraphics, leftOffset, topOffset, zoom)
        End If

    End Sub

#Region "IDisposable Support"

    ' To detect redundant calls
    Private disposedValue As Boolean

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the three owned components only on the first call. The flag is set on every
        ' path, so any later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If m_labels IsNot Nothing Then m_labels.Dispose()
                If m_myLine IsNot Nothing Then m_myLine.Dispose()
                If m_picture IsNot Nothing Then m_picture.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' MemberwiseClone copies value fields and references. The three component fields are then
    ''' replaced with what each component's Clone returns, so the copy does not hold the original's
    ''' label, line and picture references.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The MSDN Library documents that MemberwiseClone returns an Object so casting is safe
        Dim clonedCopy As Footer = DirectCast(Me.MemberwiseClone(), Footer)
        clonedCopy.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
        clonedCopy.m_myLine = DirectCast(m_myLine.Clone(), XLine)
        clonedCopy.m_picture = DirectCast(m_picture.Clone(), XPicture)
        Return clonedCopy
    End Function

End Class

''' <summary>
''' Settings for one footer: visibility, page numbering, padding, and three sub-objects for fields,
''' line and picture. Each sub-object also reads and writes its own XML section and is cloned and
''' disposed along with this object.
''' </summary>
Public Class FooterProperties : Implements IDisposable, ICloneable

    'Properties to be saved in the XML file are forced into the property grid
    'by making sure they're declared as public properties

#Region "Private Variable Declarations"

    Private _hasFileTag As Boolean
    Private _hasVersionTag As Boolean
    ''' <summary>
    ''' Defaults for a new footer: shown, starting on page 1, counting from 1, with 5 units of
    ''' padding (hundredths of an inch, according to the grid description).
    ''' </summary>
    Private _visible As Boolean = True
    Private _startPage As Integer = 1
    Private _countFromPage As Integer = 1
    Private _padding As Integer = 5
    ''' <summary>
    ''' The three sub-objects are created by these initializers before the constructor body runs,
    ''' which is what lets New write to Fields.Field1.
    ''' </summary>
    Private _fields As New FieldProperties
    Private _line As New LineProperties
    Private _picture As New PictureProperties

#End Region

#Region "Properties"

    ''' <summary>
    ''' Set by Footer.Build after it scans the labels for a file name tag.
    ''' </summary>
    Public Property HasFileTag As Boolean
        Get
            Return _hasFileTag
        End Get
        Set(value As Boolean)
            _hasFileTag = value
        End Set
    End Property

    Public Property HasVersionTag As Boolean
        Get
            Return _hasVersionTag
        End Get
        Set(value As Boolean)
            _hasVersionTag = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("", "")>
    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            _visible = value
        End Set
    End Property

    ''' <summary>
    ''' The grid's min/max validator limits edits to 1 or 2. The setter itself accepts any value, so
    ''' values set from code are not range-checked here.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 2)>
    Public Property StartPage As Integer
        Get
            Return _startPage
        End Get
        Set(value As Integer)
            _startPage = value
        End Set
    End Property

    ''' <summary>
    ''' Footer.Build copies this into the footer so SetPageNumber can offset page numbers. The grid
    ''' bounds it to 1 to 2000.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 2000)>
    Public Property CountFromPage As Integer
        Get
            Return _countFromPage
        End Get
        Set(value As Integer)
            _countFromPage = value
        End Set
    End Property

    ''' <summary>
    ''' Added once to the total footer height in Build. The grid bounds it to 0 to 100.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)>
    Public Property Padding As Integer
        Get
            Return _padding
        End Get
        Set(value As Integer)
            _padding = value
        End Set
    End Property

    ''' <summary>
    ''' Clone installs its copies through this setter and the Line and Picture setters.
    ''' </summary>
    Public Property Fields As FieldProperties
        Get
            Return _fields
        End Get
        Set(value As FieldProperties)
            _fields = value
        End Set
    End Property

    Public Property Line As LineProperties
        Get
            Return _line
        End Get
        Set(value As LineProperties)
            _line = value
        End Set
    End Property

    Public Property Picture As PictureProperties
        Get
            Return _picture
        End Get
        Set(value As PictureProperties)
            _picture = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Fills the grid with a General category, then lets Fields add its entries, then appends Line
    ''' and Picture categories bound directly to those sub-objects. Each entry names the bound
    ''' object's property as a string, so these strings must match the public property names. Every
    ''' category is tagged Category and every property Refresh.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim mainCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim latestCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim latestProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Build the "General" Category
        latestCategory = propGrid.AppendRootCategory(1, "General")
        latestCategory.Property.Tag = PropertyTagEnumeration.Category

        latestProperty = propGrid.AppendProperty(latestCategory, 2, "Visible", Me, "Visible", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        latestProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Determines whether the footer is visible."

        latestProperty = propGrid.AppendProperty(latestCategory, 4, "Starting Page", Me, "StartPage", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Sets the starting page for the footer. Range 1 to 2."

        latestProperty = propGrid.AppendProperty(latestCategory, 4, "Page Count From", Me, "CountFromPage", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Sets the page number to start the page count from. Useful when combining documents into a single package."

        latestProperty = propGrid.AppendProperty(latestCategory, 4, "Padding", Me, "Padding", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Sets the padding between the footer and the document items in hundredths of an inch. Range 0 to 100."

        ' Called here so the field entries are added after the General category and before the
        ' Line category.
        Fields.GetProperties(propGrid)

        'Build the "Line" Category
        latestCategory = propGrid.AppendRootCategory(1, "Line")
        latestCategory.Property.Tag = PropertyTagEnumeration.Category

        latestProperty = propGrid.AppendProperty(latestCategory, 2, "Visible", Line, "Visible", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        latestProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Determines whether a line is visible above the footer."

        latestProperty = propGrid.AppendProperty(latestCategory, 1, "Color", Line, "LineColor", "")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Specifies the color used to display the line. Press the ellipsis button to display the color selection dialog."

        latestProperty = propGrid.AppendProperty(latestCategory, 4, "Width", Line, "LineWidth", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Sets the width of the line in 100ths of an inch. Valid range is 1 to 10."

        latestProperty = propGrid.AppendProperty(latestCategory, 4, "Padding", Line, "LinePadding", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Sets padding between the line and the rest of the footer in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 50."

        'Build the "Picture" Category
        latestCategory = propGrid.AppendRootCategory(1, "Picture")
        latestCategory.Property.Tag = PropertyTagEnumeration.Category

        latestProperty = propGrid.AppendProperty(latestCategory, 2, "Visible", Picture, "PictureVisible", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        latestProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Determines whether the picture is displayed in the footer."

        latestProperty = propGrid.AppendProperty(latestCategory, 12, "Picture", Picture, "MyPicture", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        latestProperty = propGrid.AppendProperty(latestCategory, 1, "Alignment", Picture, "PictureAlign", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("list")
        latestProperty.Property.Comment = "Specifies the alignment of the picture in the footer."
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh

        latestProperty = propGrid.AppendProperty(latestCategory, 4, "Size Adjustment", Picture, "FrameHeight", "")
        latestProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        latestProperty.Property.Tag = PropertyTagEnumeration.Refresh
        latestProperty.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."


    End Sub

    Public Sub New()
        'make sure field 1 is filled with the copyright notice
        Fields.Field1 = "© 2015 Brightfield Learning"

    End Sub

    ''' <summary>
    ''' Writes the footer's own properties inside one Footer element and closes it, then writes
    ''' fields, line and picture as separate sections after it, identified by dotted names.
    ''' ReadProperties looks for the same names. A null writer is returned unchanged and nothing is
    ''' written.
    ''' </summary>
    Public Function WriteProperties(writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("Footer", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, String.Empty)
            writer.WriteEndElement()

            writer = Fields.WriteProperties(writer, "Footer.Fields")
            writer = Line.WriteProperties(writer, "Footer.Line")
            writer = Picture.WriteProperties(writer, "Footer.Picture")
        End If
        Return writer

    End Function

    ''' <summary>
    ''' Each reader gets its own clone of the iterator, so one section's navigation does not move
    ''' the position the next starts from. The result is True whatever the readers find. A null
    ''' iterator raises NullReferenceException at the first Clone call.
    ''' </summary>
    Friend Function ReadProperties(myIterator As XPath.XPathNodeIterator) As Boolean
        Call XmlUtilities.ReadProperties(myIterator.Clone, Me, "Footer")
        Fields.ReadProperties(myIterator.Clone, "Footer.Fields")
        Line.ReadProperties(myIterator.Clone, "Footer.Line")
        Picture.ReadProperties(myIterator.Clone, "Footer.Picture")
        Return True

    End Function

#Region "IDisposable Support"

    ' To detect redundant calls
    Private disposedValue As Boolean

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Same dispose-once pattern as Footer, here releasing the three settings sub-objects.
        If Not Me.disposedValue Then
            If disposing Then
                If _fields IsNot Nothing Then _fields.Dispose()
                If _line IsNot Nothing Then _line.Dispose()
                If _picture IsNot Nothing Then _picture.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Takes a shallow copy, then replaces the three sub-objects through their setters with what
    ''' their own Clone calls return. The copy therefore does not hold the original's fields, line
    ''' and picture references.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The MSDN Library documents that MemberwiseClone returns an Object so casting is safe
        Dim clonedCopy As FooterProperties = DirectCast(Me.MemberwiseClone(), FooterProperties)
        clonedCopy.Fields = DirectCast(Me.Fields.Clone(), FieldProperties)
        clonedCopy.Line = DirectCast(Me.Line.Clone(), LineProperties)
        clonedCopy.Picture = DirectCast(Me.Picture.Clone(), PictureProperties)
        Return clonedCopy
    End Function

End Class
