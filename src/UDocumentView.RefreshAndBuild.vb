Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.EventArguments

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region " Refresh and Build "

    ''' <summary>
    ''' Refreshes every element and rebuilds the pages. A user change: it goes on the undo stack.
    ''' </summary>
    Friend Sub RefreshAllElementsAndBuild()
        NumberExercises()
        For Each section As Section In DocumentData.Sections
            For Each element As Element In section.DataElements
                element.Refresh()
            Next
        Next
        BuildAfterChange()
    End Sub

    ''' <summary>Refreshes only the active element, then rebuilds the pages.</summary>
    Friend Sub RefreshActiveElementAndBuild()
        NumberExercises()
        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection IsNot Nothing Then
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()
            If activeElement IsNot Nothing Then activeElement.Refresh()
        End If
        BuildAfterChange()
    End Sub

    ''' <summary>Rebuilds the pages without refreshing any element (section and page changes).</summary>
    Friend Sub RefreshNoElementsAndBuild()
        BuildAfterChange()
    End Sub

    ''' <summary>
    ''' The builds made while a saved document is being opened are not changes: the opened document
    ''' becomes the state that undo returns to.
    ''' </summary>
    Private Sub BuildAfterChange()
        BuildDocument()
        If OpeningSavedDocument Then
            UndoRedo.SetCurrent(DocumentData)
        Else
            AddUndo()
        End If
    End Sub

    ''' <summary>
    ''' Lays the document out again: every section becomes a display section whose columns receive
    ''' the section's elements, and the display sections are paged in document order. The current
    ''' page is kept when it still exists and redrawn.
    ''' </summary>
    Friend Sub BuildDocument()
        NumberExercises()

        Dim background As BackgroundProperties = DocumentData.Properties.MyBackgroundProperties
        If background IsNot Nothing Then
            DocumentPages.BackgroundImage = background.MyBackgroundImage
            DocumentPages.BackgroundStretch = background.Stretch
            DocumentPages.BackgroundFirstPageOnly = background.FirstPageOnly
            DocumentPages.BackgroundVisible = background.Visible
        End If
        DocumentPages.MyHeaderProperties = DocumentData.Properties.MyHeaderProperties
        DocumentPages.MyFooterProperties = DocumentData.Properties.MyFooterProperties
        DocumentPages.ConstructHeader(DocumentData.Properties.MyHeaderProperties)
        DocumentPages.ConstructFooter(DocumentData.Properties.MyFooterProperties)

        DocumentPages.Close()
        DocumentPages.AddNewPage()
        ' The old display tree is dropped, not disposed: its rows hold the elements' own items.
        DocumentDisplay = New DocumentDisplay

        For Each section As Section In DocumentData.Sections
            Dim displaySection As New DisplaySection(section.SectionType, DocumentPages.PageInsideWidth, section.Padding, section.Border,
                                                     section.ColumnSpacing, section.ColumnWidth, section.Index, section.BackgroundColor,
                                                     section.StartOnNewPage)
            For Each element As Element In section.DataElements
                Dim columnIndex As Integer = 0
                ' Two-column sections keep each element in the column it was added to.
                If section.SectionType = Enumerations.SectionTypeEnumeration.TwoColumn Then
                    columnIndex = Math.Min(Math.Max(element.AssignedColumnIndex, 0), displaySection.Columns.Count - 1)
                End If
                element.SectionIndex = section.Index
                element.AddToDisplayColumn(displaySection.Columns(columnIndex))
            Next
            DocumentDisplay.Sections.Add(displaySection)
            DocumentPages.AddDisplaySectionToPages(displaySection)
        Next

        If Not IsValidPageIndex(CurrentPageIndex) Then CurrentPageIndex = DocumentPages.Pages.Count - 1
        If CurrentPageIndex < 0 Then CurrentPageIndex = 0
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Numbers the exercises of every set as the document's numbering asks: through the whole
    ''' document (starting again where a section restarts numbering), from 1 in each set, in
    ''' letters in each set, or not at all.
    ''' </summary>
    Private Sub NumberExercises()
        Dim numbering As NumberingProperties = DocumentData.Properties.Numbering
        If numbering Is Nothing Then Return
        Dim nextNumber As Integer = 1
        For Each section As Section In DocumentData.Sections
            If section.RestartNumbering Then nextNumber = 1
            For Each element As Element In section.DataElements
                If element.ElementType <> Enumerations.ElementTypeEnumeration.ExerciseSet Then Continue For
                Dim exerciseSet As ExerciseSet = DirectCast(element, ExerciseSet)
                Select Case numbering.NumberingSystem
                    Case Enumerations.NumberingSystemEnumeration.None
                        exerciseSet.SetExerciseNumbers(1, Enumerations.NumberingStyle.None, False)
                    Case Enumerations.NumberingSystemEnumeration.Document
                        nextNumber = exerciseSet.SetExerciseNumbers(nextNumber, numbering.NumberingStyle, False)
                    Case Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
                        exerciseSet.SetExerciseNumbers(1, numbering.NumberingStyle, True)
                    Case Else
                        exerciseSet.SetExerciseNumbers(1, numbering.NumberingStyle, False)
                End Select
            Next
        Next
    End Sub

    Private Function IsValidPageIndex(ByVal pageIndex As Integer) As Boolean
        Return pageIndex >= 0 AndAlso pageIndex < DocumentPages.Pages.Count
    End Function

#End Region

#Region " Edit Exercise "

    ''' <summary>
    ''' Double-click on the page: edits the exercise under the mouse through its set. With Shift
    ''' held the set's own editor (EditElement1) opens instead.
    ''' </summary>
    Private Sub EditExercise(ByVal pageIndex As Integer, ByVal x As Integer, ByVal y As Integer, ByVal editElement As Boolean)
        If Not IsValidPageIndex(pageIndex) Then Return
        Dim z As Single = CSng(Zoom * 0.01)
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(pageIndex).SectionSegments
            For Each column As PageSectionColumn In sectionSegment.Columns
                For Each elementSegment As PageElementSegment In column.ElementSegments
                    For Each item As Items.Item In elementSegment.Items
                        If x >= item.Left * z AndAlso x <= (item.Left + item.Width) * z AndAlso
                           y >= item.Top * z AndAlso y <= (item.Top + item.Height) * z Then
                            Dim section As Section = DocumentData.Sections(sectionSegment.SectionIndex)
                            Dim element As Element = section.DataElements(elementSegment.DataElementIndex)
                            DocumentData.ActiveDataSectionIndex = section.Index
                            section.ActiveDataElementIndex = element.Index
                            DocumentData.SelectedObject = element
                            LoadElementPropertyGrid(element)
                            Dim edited As Boolean
                            If editElement Then edited = element.EditElement1() Else edited = element.EditItem(item)
                            If edited Then RefreshActiveElementAndBuild() Else DrawPage(CurrentPageIndex)
                            Return
                        End If
                    Next
                Next
            Next
        Next
    End Sub

#End Region

#Region " Property Grid Events "

    Private Sub OnDocumentRefresh(ByVal sender As Object, ByVal e As MyEventArgs)
        RefreshActiveElementAndBuild()
    End Sub

    Private Sub OnChangePage(ByVal sender As Object, ByVal e As ChangePageEventArgs)
        If e.NextPage Then NavigateNext() Else NavigatePrevious()
    End Sub

    Private Sub OnExerciseSetGenerate(ByVal sender As Object, ByVal e As MyEventArgs)
        GenerateSet()
    End Sub

    Private Sub OnExerciseSetUpdate(ByVal sender As Object, ByVal e As MyEventArgs)
        UpdateSet()
    End Sub

    Private Sub OnExerciseSetUpdateSecondary(ByVal sender As Object, ByVal e As MyEventArgs)
        UpdateSetSecondary()
    End Sub

    ''' <summary>A grid button (font, editor...) was pressed: the selected element handles it.</summary>
    Private Sub OnEdit(ByVal sender As Object, ByVal e As EditEventArgs)
        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing OrElse DocumentData.SelectedObject Is Nothing Then Return
        If DocumentData.SelectedObject.ObjectType = Enumerations.ObjectTypeEnumeration.Section Then Return
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return
        If activeElement.EditItem(CType(e.PropertyId, Enumerations.PropertyIdEnumeration)) Then
            RefreshActiveElementAndBuild()
            ElementPropertyGrid.Refresh()
        End If
    End Sub

#End Region

End Class
