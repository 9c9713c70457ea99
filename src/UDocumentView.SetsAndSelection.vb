' Handles exercise-set commands, document-wide background and numbering edits, mouse selection,
' and drawing of selection highlights for the document view. Commands find the active section with
' AcquireActiveDataSection and its active element, change them, then call one of the
' refresh-and-build methods. A click is hit-tested by scaling page-unit geometry by Zoom percent
' and comparing it with pointer pixels. The matching section segment, column and element segment
' update ActiveDataSectionIndex, ActiveSegmentColumnIndex, ActiveDataElementIndex and
' DocumentData.SelectedObject, and then the current page is redrawn. The drawing helpers read that
' same selection state to outline the active element, bracket sections and mark the active column
' with arrows.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

#End Region

#Region "Public Methods"

#Region "All Data"

    ''' <summary>
    ''' Acts only on the active element, and only when it is an exercise set; with no active
    ''' section, no active element or another element type, nothing changes and nothing is rebuilt.
    ''' </summary>
    Friend Sub ShuffleSet()

        Dim dataSection As DocData.Section = AcquireActiveDataSection()

        If dataSection Is Nothing = False Then
            Dim element As DocData.Element = dataSection.AcquireActiveDataElement()
            If element Is Nothing = False Then
                If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As DocData.ExerciseSet = DirectCast(element, DocData.ExerciseSet)
                    ' Shuffle runs before UpdateAnswerBank, so the bank update sees the new order.
                    exerciseSet.Shuffle()
                    exerciseSet.UpdateAnswerBank()
                    ' Only the active element is refreshed here, whereas ShuffleSets refreshes
                    ' everything.
                    RefreshActiveElementAndBuild()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the same shuffle and answer-bank update as ShuffleSet to every exercise set in every
    ''' section, whatever is selected.
    ''' </summary>
    Friend Sub ShuffleSets()

        For Each section As DocData.Section In DocumentData.Sections
            For Each dataElement As DocData.Element In section.DataElements
                If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As DocData.ExerciseSet = DirectCast(dataElement, DocData.ExerciseSet)
                    exerciseSet.Shuffle()
                    exerciseSet.UpdateAnswerBank()
                End If
            Next
        Next

        ' One full refresh after both loops, rather than one per set.
        RefreshAllElementsAndBuild()

    End Sub

    ''' <summary>
    ''' Gives every exercise set's answer bank the same visibility; elements of other types are
    ''' skipped.
    ''' </summary>
    Friend Sub ShowAnswerBanks(ByVal visible As Boolean)
        For Each section As DocData.Section In DocumentData.Sections
            For Each dataElement As DocData.Element In section.DataElements
                If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As DocData.ExerciseSet = DirectCast(dataElement, DocData.ExerciseSet)
                    exerciseSet.AnswerBank.Visible = visible
                End If
            Next
        Next

        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' UpdateSet and UpdateSetSecondary share the same active-element lookup and differ only in
    ''' which ExerciseSet update method they call.
    ''' </summary>
    Friend Sub UpdateSet()

        Dim dataSection As DocData.Section = AcquireActiveDataSection()

        If dataSection Is Nothing = False Then
            Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement()
            If dataElement Is Nothing = False Then
                If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As DocData.ExerciseSet = DirectCast(dataElement, DocData.ExerciseSet)
                    exerciseSet.ExerciseSetUpdate()
                    RefreshActiveElementAndBuild()
                End If
            End If
        End If


    End Sub

    Friend Sub UpdateSetSecondary()

        Dim dataSection As DocData.Section = AcquireActiveDataSection()

        If dataSection Is Nothing = False Then
            Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement()
            If dataElement Is Nothing = False Then
                If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As DocData.ExerciseSet = DirectCast(dataElement, DocData.ExerciseSet)
                    exerciseSet.ExerciseSetUpdateSecondary()
                    RefreshActiveElementAndBuild()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Flips m_answerKey and redraws only the current page; unlike the set commands, no rebuild is
    ''' requested.
    ''' </summary>
    Friend Sub ShowKey()
        If m_answerKey = False Then
            m_answerKey = True
        Else
            m_answerKey = False
        End If
        DrawPage(CurrentPageIndex)
    End Sub

    Public Sub EditBackground()
        ' The dialog works on a clone, so Cancel leaves the document's background untouched; on OK
        ' a further clone is stored, so the document does not hold the dialog's own object.
        Using formBackground As New FormBackground
            ' The wait cursor covers only the cloning of the current background before the dialog
            ' opens.
            Cursor.Current = Cursors.WaitCursor

            formBackground.MyBackgroundProperties = CType(DocumentData.Properties.MyBackgroundProperties.Clone, BackgroundProperties)

            Cursor.Current = Cursors.Default

            Dim dialogResult As System.Windows.Forms.DialogResult = formBackground.ShowDialog(Me)

            If dialogResult = Windows.Forms.DialogResult.OK Then
                DocumentData.Properties.MyBackgroundProperties = CType(formBackground.MyBackgroundProperties.Clone, BackgroundProperties)

                ' When the dialog ends with no image, both the image and OriginalImage are cleared
                ' on the stored copy.
                If formBackground.MyBackgroundProperties.MyBackgroundImage Is Nothing = True Then
                    DocumentData.Properties.MyBackgroundProperties.MyBackgroundImage = Nothing
                    DocumentData.Properties.MyBackgroundProperties.OriginalImage = Nothing
                End If

                ' A background change rebuilds the document without refreshing elements.
                RefreshNoElementsAndBuild()
            End If
        End Using
    End Sub

    Public Sub EditNumbering()
        ' Declared outside the Using block so the result can still be checked after the form is
        ' disposed.
        Dim dialogResult As System.Windows.Forms.DialogResult
        Using formNumbering As New FormNumbering
            ' The numbering object is handed to the dialog directly, while the font is cloned
            ' first.
            formNumbering.Numbering = DocumentData.Properties.Numbering
            formNumbering.FontNumbering = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
            formNumbering.ColorNumbering = FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering
            dialogResult = formNumbering.ShowDialog(Me)
            If dialogResult = Windows.Forms.DialogResult.OK Then
                ' On OK the result is written both to the document and to the application-wide
                ' settings, each as its own clone.
                DocumentData.Properties.Numbering = CType(formNumbering.Numbering.Clone, NumberingProperties)
                FormWorkspace.AppSettings.Numbering = CType(formNumbering.Numbering.Clone(), NumberingProperties)
                FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering = FontUtilities.GetFontClone(formNumbering.FontNumbering)
                FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering = formNumbering.ColorNumbering
            End If
        End Using

        ' Element updates run after the form is disposed and read the font and colour back from
        ' AppSettings, not from the form.
        If dialogResult = Windows.Forms.DialogResult.OK Then
            Dim exerciseSet As DocData.ExerciseSet = Nothing
            For Each section As DocData.Section In DocumentData.Sections
                For Each element As DocData.Element In section.DataElements
                    ' Every element, not only exercise sets, receives the new numbering font and
                    ' colour.
                    element.ApplyFontChange(Enumerations.FontChangeEnumeration.Numbering, FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
                    element.ApplyColorChange(Enumerations.ColorChangeEnumeration.Numbering, FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering)
                    If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                        exerciseSet = DirectCast(element, DocData.ExerciseSet)
                        ' Exercise sets also take the document's numbering direction.
                        exerciseSet.Numbering.Direction = DocumentData.Properties.Numbering.Direction
                    End If
                Next

            Next

            RefreshAllElementsAndBuild()
            ' The property grid is refreshed after the rebuild so it shows values from the updated
            ' data.
            ElementPropertyGrid.Refresh()
        End If

    End Sub

#End Region

#End Region

#Region "Private Methods"
#End Region

#Region "Mouse Down"

    Private Sub PictureBoxDocument_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxDocument.MouseClick
        ' Clicks are ignored until pagination has produced at least one page.
        If Me.DocumentPages.Pages.Count = 0 Then
            'No pages yet.
            Exit Sub
        End If

        ' An out-of-range current page is clamped to the last page, so the Pages.Item lookup in
        ' SetActiveItem stays in range.
        If IsValidPageIndex(CurrentPageIndex) = False Then
            CurrentPageIndex = Me.DocumentPages.Pages.Count - 1
        End If

        SetActiveItem(CurrentPageIndex, e.X, e.Y)

        PanelDocumentViewDocumentBase.Focus()
    End Sub

    Private Sub PictureBoxDocument_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxDocument.MouseDoubleClick
        ' Holding Shift while double-clicking passes True as editElement to EditExercise.
        Dim editElement As Boolean = My.Computer.Keyboard.ShiftKeyDown
        EditExercise(CurrentPageIndex, e.X, e.Y, editElement)
    End Sub

    ''' <summary>
    ''' Zoom is a percentage, so z converts page units to pointer pixels; with Zoom 150 and
    ''' InsideLeft 60, any x below 90 counts as a margin click.
    ''' </summary>
    Private Sub SetActiveItem(ByVal pageIndex As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim activeDataElement As DocData.Element = Nothing
        If Me.DocumentData.Sections.Count < 1 Then
            Exit Sub
        End If
        Dim pageDataSection As DocData.Section = AcquireActiveDataSection()

        'This gets the page that was clicked.
        Dim clickedPage As Page
        clickedPage = Me.DocumentPages.Pages.Item(pageIndex)
        Dim dataElementIndex As Integer

        Dim z As Single = CSng(Me.Zoom * 0.01)

        ' A margin click selects the section whose segment spans y, using strict bounds, and never
        ' selects an element.
        If x < clickedPage.InsideLeft * z Then
            'We clicked on the margin.
            For Each ps As PageSectionSegment In clickedPage.SectionSegments
                If y > (ps.Top * z) And y < ((ps.Top + ps.Height) * z) Then
                    Me.DocumentData.ActiveDataSectionIndex = ps.SectionIndex
                    SelectSection()
                    GoTo DrawCurrentPage
                End If
            Next
        Else
            ' In the body, section bounds are inclusive, so a y exactly on a segment edge matches
            ' that segment here but not in the margin branch.
            For Each ps As PageSectionSegment In clickedPage.SectionSegments
                'We are not on the margin, we clicked on a section.
                If y >= (ps.Top * z) And y <= ((ps.Top + ps.Height) * z) Then
                    Me.DocumentData.ActiveDataSectionIndex = ps.SectionIndex

                    ' Re-acquired because ActiveDataSectionIndex has just changed.
                    pageDataSection = AcquireActiveDataSection()

                    ' The active column is set before the element search, even if no element is
                    ' hit.
                    SetActiveColumn(ps, x)
                    ' A section with no elements is selected as a whole.
                    If pageDataSection.DataElements.Count < 1 Then
                        SelectSection()
                        GoTo DrawCurrentPage
                    End If

                    'Select clicked column here.
                    For Each sequencedColumn As PageSectionColumn In ps.Columns
                        ' Column bounds are strict, while element-segment bounds are inclusive on
                        ' both axes, so a point exactly on a column edge selects no element.
                        If x > (sequencedColumn.Left * z) And x < ((sequencedColumn.Left + sequencedColumn.Width) * z) Then

                            For Each seg2 As PageElementSegment In sequencedColumn.ElementSegments
                                If y >= seg2.Top * z And y <= ((seg2.Top + seg2.Height) * z) And x >= seg2.Left * z And x <= ((seg2.Left + seg2.Width) * z) Then
                                    dataElementIndex = seg2.DataElementIndex
                                    ' The index is stored before the lookup; if DataElements
                                    ' throws ArgumentOutOfRangeException, control jumps to the
                                    ' redraw and SelectedObject keeps its old value.
                                    pageDataSection.ActiveDataElementIndex = dataElementIndex


                                    Try
                                        activeDataElement = pageDataSection.DataElements(dataElementIndex)
                                    Catch ex As ArgumentOutOfRangeException
                                        GoTo DrawCurrentPage
                                    End Try

                                    ' Compares keys, so clicking the already selected element only
                                    ' redraws, without reloading the property grid or updating the
                                    ' move buttons.
                                    If activeDataElement.Key <> Me.DocumentData.SelectedObject.Key Then
                                        Me.DocumentData.SelectedObject = activeDataElement
                                        LoadElementPropertyGrid(activeDataElement)
                                        FormWorkspace.UpdateMoveButtons()
                                    End If

                                    GoTo DrawCurrentPage
                                End If
                            Next
                        End If
                    Next

                    'If we get here, we didn't click on an Element.
                    SelectSection()
                    GoTo DrawCurrentPage

                End If
            Next
        End If

' Every path ends here; a click that matches no segment leaves the selection as it was but still
' redraws the page.
DrawCurrentPage:
        DrawPage(CurrentPageIndex)
    End Sub

    Private Sub SelectSection()

        ' Makes the active section the selected object and shows it in the property grid.
        Dim pageDataSection As DocData.Section = AcquireActiveDataSection()

        Me.DocumentData.SelectedObject = pageDataSection

        ' The key is built from the 1-based index and the column type; index 0 gives "Section 1 "
        ' followed by ColumnType.
        pageDataSection.Key = "Section " & (pageDataSection.Index + 1) & " " & pageDataSection.ColumnType

        LoadElementPropertyGrid(pageDataSection)

        FormWorkspace.UpdateMoveButtons()
    End Sub

    ''' <summary>
    ''' Only TwoColumn sections track a column; the index is the position in the segment's Columns
    ''' list. If x lies between or outside the columns, the earlier index is kept.
    ''' </summary>
    Private Sub SetActiveColumn(ByVal sectionSegment As PageSectionSegment, ByVal x As Integer)
        Dim dataSection As DocData.Section = AcquireActiveDataSection()

        If dataSection.SectionType = Enumerations.SectionTypeEnumeration.TwoColumn Then
            Dim column As PageSectionColumn
            Dim z As Single = CSng(Me.Zoom * 0.01)
            For index As Integer = 0 To sectionSegment.Columns.Count - 1
                column = sectionSegment.Columns.Item(index)
                If x > (column.Left * z) And x < ((column.Left + column.Width) * z) Then
                    dataSection.ActiveSegmentColumnIndex = index
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Outlines the active element on the given page. AutoColumn sections search every column, and
    ''' other types search only the active column.
    ''' </summary>
    Private Sub DrawActiveElementSurround(ByVal graphics As Graphics, ByVal zoom As Single, ByVal page As Integer)

        Dim dataSection As DocData.Section = AcquireActiveDataSection()
        If dataSection Is Nothing Then Exit Sub

        Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement()
        Dim top As Integer
        Dim left As Integer
        Dim width As Integer
        Dim height As Integer
        Dim columnSegment As PageSectionColumn

        ' A section can have several segments on one page, and each one whose SectionIndex matches
        ' is searched.
        For Each sectionSegment As PageSectionSegment In Me.DocumentPages.Pages(page).SectionSegments
            If sectionSegment.SectionIndex = dataSection.Index Then
                If dataSection.SectionType = Enumerations.SectionTypeEnumeration.AutoColumn Then
                    For Each sequencedColumn As PageSectionColumn In sectionSegment.Columns
                        For Each seg As PageElementSegment In sequencedColumn.ElementSegments
                            If seg.DataElementIndex = dataElement.Index Then
                                top = seg.Top
                                left = seg.Left
                                width = seg.Width
                                height = seg.Height

                                Me.DrawBox(left, top, width, height, graphics, zoom)

                                ' Exit For leaves only the inner loop, so each column can still
                                ' yield one box.
                                Exit For
                            End If
                        Next
                    Next
                Else

                    ' For non-AutoColumn sections, ActiveSegmentColumnIndex indexes this segment's
                    ' Columns directly.
                    columnSegment = sectionSegment.Columns(dataSection.ActiveSegmentColumnIndex)

                    For Each seg As PageElementSegment In columnSegment.ElementSegments
                        If seg.DataElementIndex = dataElement.Index Then
                            top = seg.Top
                            left = seg.Left
                            width = seg.Width
                            height = seg.Height

                            Me.DrawBox(left, top, width, height, graphics, zoom)

                            Exit For
                        End If
                    Next


                End If

            End If
        Next
        ' Section indicators are drawn after the box, so they paint over it.
        DrawSectionIndicators(graphics, zoom, page)

    End Sub

    ''' <summary>
    ''' Resets the selection to the first element segment of the page's first section segment,
    ''' overwriting the active section, active element and SelectedObject, then outlines it.
    ''' </summary>
    Private Sub DrawInitialActiveElementSurround(ByVal graphics As Graphics, ByVal zoom As Single, ByVal pageIndex As Integer)
        ' A page without section segments, columns or element segments returns without changing
        ' the selection or drawing.
        If Me.DocumentPages.Pages.Item(pageIndex).SectionSegments.Count < 1 Then
            Exit Sub
        End If

        'We graphically restore the selected Element.
        Dim fseg As PageSectionSegment = Me.DocumentPages.Pages.Item(pageIndex).SectionSegments.Item(0)

        If fseg.Columns.Count < 1 Then
            Exit Sub
        End If

        Dim fc As PageSectionColumn = fseg.Columns.Item(0)

        If fc.ElementSegments.Count < 1 Then
            Exit Sub
        End If

        Dim fes As PageElementSegment = fc.ElementSegments.Item(0)

        Dim dataSectionIndex As Integer = fseg.SectionIndex

        ' Unlike a click, this path sets SelectedObject directly and does not reload the property
        ' grid.
        DocumentData.ActiveDataSectionIndex = dataSectionIndex

        Dim dataSection As DocData.Section = DocumentData.Sections(dataSectionIndex)

        dataSection.ActiveDataElementIndex = fes.DataElementIndex

        Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement()
        Me.DocumentData.SelectedObject = dataElement

        Dim top As Integer = fes.Top
        Dim left As Integer = fes.Left
        Dim width As Integer = fes.Width
        Dim height As Integer = fes.Height

        Me.DrawBox(left, top, width, height, graphics, zoom)

        Me.DrawSectionIndicators(graphics, zoom, pageIndex)

    End Sub

    ''' <summary>
    ''' Draws a translucent highlight frame that grows 3 page units on each side before scaling;
    ''' with x 100, width 200 and zoom 2, x becomes 194, width 412, and the pen is 14 wide.
    ''' </summary>
    Private Sub DrawBox(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal graphics As Graphics, ByVal zoom As Single)

        Dim color As Color

        ' An element selection gets alpha 120 and any other selection alpha 60, so element
        ' highlights appear stronger.
        If Me.DocumentData.SelectedObject.ObjectType = Enumerations.ObjectTypeEnumeration.Element Then
            color = Color.FromArgb(120, System.Drawing.SystemColors.Highlight)
        Else
            color = Color.FromArgb(60, System.Drawing.SystemColors.Highlight)
        End If

        Dim pen As Pen = New Pen(color)

        pen.Width = 7 * zoom ' so, 7 * 2 = 14 at 200%.

        x = CInt(((x - 3) * zoom))
        y = CInt(((y - 3) * zoom))
        width = CInt(((width + 6) * zoom))
        height = CInt(((height + 6) * zoom))

        Dim rectangle As Rectangle = New Rectangle(x, y, width, height)

        graphics.DrawRectangle(pen, rectangle)
        pen.Dispose()

    End Sub

    Public Sub DrawSectionIndicators(ByVal graphics As Graphics, ByVal zoom As Single, ByVal page As Integer)

        ' Takes the active section once and uses it to colour the brackets and choose the arrows.
        Dim dataSection As DocData.Section = AcquireActiveDataSection()

        For Each sectionSegment As PageSectionSegment In Me.DocumentPages.Pages(page).SectionSegments
            ' Every segment's bracket is drawn first; the second loop redraws the active section's
            ' segments so their colour lies on top of overlapping gray lines.
            DrawSectionIndicator(graphics, zoom, sectionSegment)
        Next

        For Each sectionSegment As PageSectionSegment In Me.DocumentPages.Pages(page).SectionSegments
            If sectionSegment.SectionIndex = dataSection.Index Then
                DrawSectionIndicator(graphics, zoom, sectionSegment)
            End If
        Next

        If dataSection Is Nothing = False Then
            ' Column arrows are drawn only for TwoColumn sections whose matching segments have
            ' columns.
            If dataSection.SectionType = Enumerations.SectionTypeEnumeration.TwoColumn Then
                For Each sectionSegment As PageSectionSegment In Me.DocumentPages.Pages(page).SectionSegments
                    If sectionSegment.SectionIndex = dataSection.Index Then
                        If sectionSegment.Columns.Count > 0 Then
                            ' The arrow's direction follows the column index: 0 points right from
                            ' the left side, any other index points left from the right side.
                            DrawActiveColumnIndicator(graphics, zoom, sectionSegment.Columns(dataSection.ActiveSegmentColumnIndex), dataSection.ActiveSegmentColumnIndex)
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>Draws a single section indicator.</summary>
    Public Sub DrawSectionIndicator(ByVal graphics As Graphics, ByVal zoom As Single, ByVal sectionSegment As PageSectionSegment)

        ' Colour rule: when sections are selected, the selected section is SteelBlue; otherwise
        ' the active section is Orchid. Every other segment is LightGray.
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim pen As System.Drawing.Pen
        Dim rectangle As Rectangle
        Dim sx1 As Single
        Dim sx2 As Single
        Dim sy1 As Single
        Dim sy2 As Single
        Dim linecolor As Color

        ' Get the active section.
        Dim dataSection As DocData.Section = AcquireActiveDataSection()

        If DocumentData.SelectedObject.ObjectType = Enumerations.ObjectTypeEnumeration.Section Then

            'Section's are selected.

            'Determine if we are drawing the active Data Section.
            If sectionSegment.SectionIndex = DocumentData.SelectedObject.Index Then
                ' Yes, we are.
                linecolor = Color.SteelBlue
            Else
                ' No, we are not.
                linecolor = Color.LightGray
            End If
        Else
            'Section's are not selected.

            'Determine if we are drawing the active Data Section.
            If sectionSegment.SectionIndex = dataSection.Index Then
                ' Yes, we are.
                linecolor = Color.Orchid
            Else
                ' No, we are not.
                linecolor = Color.LightGray
            End If
        End If

        ' Each column gets its own dotted dark-gray outline, scaled by zoom.
        For Each column As PageSectionColumn In sectionSegment.Columns()
            Dim x = CInt(column.Left * zoom)
            Dim y = CInt(column.Top * zoom)
            Dim width = CInt((column.Width * zoom))
            Dim height = CInt((column.Height * zoom))

            pen = New Pen(System.Drawing.Color.DarkGray, 1)
            pen.DashPattern = New Single() {1, 2}

            rectangle = New Rectangle(x, y, width, height)

            graphics.DrawRectangle(pen, rectangle)
            pen.Dispose()
        Next

        ' The bracket sits in the left margin between page x 6 and 16 and spans the segment's full
        ' height; at zoom 1.5 it runs from 9 to 24 pixels across.
        pen = New Pen(linecolor, 2)

        ' Draw the brackets.

        'The left bracket...
        'The top of the left bracket...
        sx1 = 6 * zoom
        sx2 = 16 * zoom
        sy1 = sectionSegment.Top * zoom
        sy2 = sectionSegment.Top * zoom
        graphics.DrawLine(pen, sx1, sy1, sx2, sy2)

        'The left side of the left bracket...
        sx1 = 6 * zoom
        sx2 = 6 * zoom
        sy1 = sectionSegment.Top * zoom
        sy2 = (sectionSegment.Top + sectionSegment.Height) * zoom
        graphics.DrawLine(pen, sx1, sy1, sx2, sy2)

        'The bottom side of the left bracket...
        sx1 = 6 * zoom
        sx2 = 16 * zoom
        sy1 = (sectionSegment.Top + sectionSegment.Height) * zoom
        sy2 = (sectionSegment.Top + sectionSegment.Height) * zoom
        graphics.DrawLine(pen, sx1, sy1, sx2, sy2)

        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Arrow count depends on column height in page units: under 50 gives one centred arrow, 50 to
    ''' 200 gives two at top and bottom, and over 200 adds a third in the middle.
    ''' </summary>
    Public Shared Sub DrawActiveColumnIndicator(ByVal graphics As Graphics, ByVal zoom As Single, ByVal column As PageSectionColumn, ByVal columnIndex As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If column Is Nothing Then Throw New ArgumentNullException("column")

        Dim sx1 As Integer
        Dim sy1 As Integer
        Dim tr_height As Integer = 9
        Dim tr_base As Integer = 16
        Dim pointLeft As Boolean

        If columnIndex = 0 Then
            ' The base is 14 units left of the column and the tip extends 9 to the right, leaving
            ' a 5-unit gap; the right column mirrors this past its right edge.
            sx1 = column.Left - tr_height - 5 ' The left column
        Else
            sx1 = column.Left + column.Width + 5 + tr_height ' The right column
            sy1 = column.Top
            pointLeft = True
        End If

        Select Case column.Height
            Case Is < 50
                ' Centres the arrow vertically; with Top 100 and Height 30, sy1 = 100 + 15 - 8 =
                ' 107.
                sy1 = column.Top + ((column.Height \ 2) - (tr_base \ 2))
                DrawArrow(graphics, zoom, sx1, sy1, tr_height, tr_base, pointLeft)
            Case 50 To 200
                'Draw two
                sy1 = column.Top
                DrawArrow(graphics, zoom, sx1, sy1, tr_height, tr_base, pointLeft)
                ' Puts the bottom arrow flush with the column bottom; with Top 40 and Height 100,
                ' the arrows start at 40 and 124.
                sy1 = column.Top + column.Height - tr_base
                DrawArrow(graphics, zoom, sx1, sy1, tr_height, tr_base, pointLeft)
            Case Is > 200
                'Draw three
                sy1 = column.Top
                DrawArrow(graphics, zoom, sx1, sy1, tr_height, tr_base, pointLeft)
                sy1 = column.Top + ((column.Height \ 2) - (tr_base \ 2))
                DrawArrow(graphics, zoom, sx1, sy1, tr_height, tr_base, pointLeft)
                sy1 = column.Top + column.Height - tr_base
                DrawArrow(graphics, zoom, sx1, sy1, tr_height, tr_base, pointLeft)
        End Select
    End Sub

    ''' <summary>
    ''' Builds a filled triangle from (startX, startY) to a tip triangleHeight units away at half
    ''' the base's height, then back to startY + triangleBase. Points are computed in page units and
    ''' then scaled and rounded.
    ''' </summary>
    Public Shared Sub DrawArrow(ByVal graphics As Graphics, ByVal zoom As Single, ByVal startX As Integer, ByVal startY As Integer, ByVal triangleHeight As Integer, ByVal triangleBase As Integer, ByVal pointLeft As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim brush As SolidBrush
        brush = New SolidBrush(System.Drawing.Color.SteelBlue)

        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer

        ' Integer division, so an odd triangleBase puts the tip half a unit above true centre.
        Dim base As Integer = triangleBase \ 2

        Using path As New GraphicsPath
            If pointLeft = False Then
                'The Top To Hypotenuse
                x1 = CInt(startX * zoom)
                y1 = CInt(startY * zoom)
                x2 = CInt((startX + triangleHeight) * zoom)
                y2 = CInt((startY + base) * zoom)
                path.AddLine(x1, y1, x2, y2)

                'The Hypotenuse To Bottom
                x1 = CInt((startX + triangleHeight) * zoom)
                y1 = CInt((startY + base) * zoom)
                x2 = CInt(startX * zoom)
                y2 = CInt((startY + triangleBase) * zoom)
                path.AddLine(x1, y1, x2, y2)

            Else
                'The Top To Hypotenuse
                x1 = CInt(startX * zoom)
                y1 = CInt(startY * zoom)
                x2 = CInt((startX - triangleHeight) * zoom)
                y2 = CInt((startY + base) * zoom)
                path.AddLine(x1, y1, x2, y2)

                'The Hypotenuse To Bottom
                x1 = CInt((startX - triangleHeight) * zoom)
                y1 = CInt((startY + base) * zoom)
                x2 = CInt(startX * zoom)
                y2 = CInt((startY + triangleBase) * zoom)
                path.AddLine(x1, y1, x2, y2)

            End If


            ' Closing the figure adds the vertical back edge of the triangle.
            path.CloseFigure()

            graphics.FillPath(brush, path)

        End Using
        ' The brush is created outside the Using, so it is disposed explicitly after the path.
        brush.Dispose()

    End Sub

#End Region

End Class
