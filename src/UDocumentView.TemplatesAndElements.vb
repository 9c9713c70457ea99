' Adds, pastes, moves, deletes and regenerates the sections and elements of the open document, and
' writes the whole document out as an indented XML template file. Each edit changes DocumentData
' (the sections list, ActiveDataSectionIndex and SelectedObject), refreshes the property grid,
' rebuilds the page layout, then finds the page showing the active object by scanning
' DocumentPages and draws it. The page lookups read the layout, so they must run after the rebuild
' that follows a change. Element keys come from a running per-name count kept by GetElementKey.
Imports System.IO
Imports System.Xml
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items

Partial Public Class UDocumentView
    Inherits UserControl

#Region " Private Variables "

#End Region

#Region " Public Methods - Save Document "

    ''' <summary>
    ''' Save datadoc as a template to 6.2 file form.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function SaveAsTemplate() As Boolean
        ' The template file goes straight into this folder as "<name>.mrd". The name typed in the
        ' dialog is used as it stands.
        Dim templatesFolder As String = FileUtilities.AcquireTemplatesFolder()

        ' Set up the thumbnail image.
        Dim firstPage As Page = Me.GetDocumentPage()
        ' The same 155 by 200 thumbnail is made again by WriteDocumentThumbnail and stored in the
        ' file. This copy is only shown in the dialog. A document with no pages shows no picture.
        Dim image As Image = Nothing
        If (Not firstPage Is Nothing) Then
            image = ImageUtilities.GetDocumentThumbnail(firstPage, 155, 200)
        End If

        Using formAddTemplate As New FormAddTemplate()
            ' Set the thumbnail. 
            If (Not image Is Nothing) Then formAddTemplate.PictureBox.Image = image
            ' Nothing is written unless the dialog returns OK. Cancel falls through to Return
            ' False.
            Dim result As DialogResult = formAddTemplate.ShowDialog()

            If result = DialogResult.OK Then
                Dim filePath As String = String.Empty

                Dim fs As FileStream = Nothing
                Try
                    ' For example, a name of "Fractions" is saved as "<templates
                    ' folder>\Fractions.mrd".
                    filePath = templatesFolder & "\" & formAddTemplate.TextBoxName.Text & ".mrd"
                    ' Passing True and a message lets the helper report a stream it cannot open. A
                    ' Nothing result is just skipped below, so no second message is shown.
                    fs = FileUtilities.OpenFileStreamWrite(filePath, True, "Template could not be saved.")
                    ' Save the data document. A file that could not be made has already been reported.
                    If fs IsNot Nothing AndAlso Me.SaveDocument(fs) Then
                        ' Add a tooltip to the template button.
                        CType(My.Forms.FormWorkspace.TabControlDocuments.SelectedTab, BaseItem).Tooltip = filePath

                        ' Set the tab's name and the TabItem tooltip.
                        My.Forms.FormWorkspace.TabControlDocuments.SelectedTab.Text = Me.FileName
                        ' The Finally block still runs before this return, so the stream is closed
                        ' on success too.
                        Return True
                    End If
                Finally
                    ' An IOException raised while closing is swallowed, so a template that has
                    ' already been written is not reported as failed.
                    Try
                        '  Do close the stream any exceptions.
                        If Not fs Is Nothing Then fs.Dispose()
                    Catch ex As IOException
                        ' Do not throw an exception at this stage.
                    End Try
                End Try
            End If

            ' Reached on Cancel, when the stream could not be opened, or when SaveDocument returns
            ' False.
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Gets reference to the page used to create the thumbnail.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDocumentPage() As Page
        ' Nothing is the "no pages" result. Both thumbnail callers check for it before drawing.
        Dim thumbnailPage As Page = Nothing
        If (Me.DocumentPages.Pages.Count > 0) Then
            thumbnailPage = Me.DocumentPages.Pages(0)
        End If
        Return thumbnailPage
    End Function

    ''' <summary>
    ''' Save Document To FileStream
    ''' </summary>
    ''' <returns>True if successful.</returns>
    Private Function SaveDocument(ByVal fs As FileStream) As Boolean
        ' Only IOException and XmlException are caught and shown as a message, giving False. Any
        ' other exception reaches the caller.
        Try
            ' The Hourglass object lives for the whole write and is disposed when the Using block
            ' ends, including on the early Return True.
            Using New Hourglass
                ' Encoding.Unicode makes the file UTF-16, and the XML declaration written next
                ' names that encoding.
                Dim writer As New XmlTextWriter(fs, System.Text.Encoding.Unicode)
                With writer
                    .Formatting = Formatting.Indented
                    .Indentation = 4

                    .WriteStartDocument()
                    .WriteComment(My.Resources.TextCompanyWebsite)
                    .WriteComment(My.Resources.TextCompanyEmail)
                    .WriteComment(My.Resources.MessageXMLWarning)
                    ' The root and each container element below use the same namespace URI.
                    ' Changing it in one place would split the file across namespaces.
                    .WriteStartElement("Document", "http://www.zallalor.com")

                    ' WriteApplicationInfo returns the writer it was given, so this reassignment
                    ' keeps the same writer used by the With block.
                    writer = WriteApplicationInfo(writer)

                    ' Write the document properties and page setup.
                    .WriteStartElement("Properties", "http://www.zallalor.com")
                    ' Document properties and then print settings share one Properties element. A
                    ' reader expecting this order would break if the two calls were swapped.
                    Me.DocumentData.Properties.WriteProperties(writer)
                    Me.DocumentPages.PrintSettings.WriteProperties(writer)
                    .WriteEndElement()

                    .WriteStartElement("Sections", "http://www.zallalor.com")
                    For Each section As Section In Me.DocumentData.Sections
                        ' Each section writes its own element and its children, in list order, so
                        ' section order in the file matches the document.
                        writer = section.WriteElement(writer)
                    Next
                    .WriteEndElement() ' </Sections>

                    ' Save the document thumbnail for use in the templating system.
                    Me.WriteDocumentThumbnail(writer)

                    ' The thumbnail is written before the root is closed, so it sits inside
                    ' Document after Sections.
                    .WriteEndElement() ' </Document>
                    .WriteEndDocument()
                    ' Flush pushes buffered XML into the FileStream before the caller disposes it.
                    ' The writer itself is not closed here.
                    .Flush()
                End With

                ' Reaching this line means every write completed. Returning inside Using still
                ' disposes the Hourglass.
                Return True
            End Using

        Catch ex As IOException
            Utilities.ShowErrorMessage("Document could not be saved. Reason: " & ex.Message)
        Catch ex As XmlException
            Utilities.ShowErrorMessage("Document could not be saved. Reason: " & ex.Message)
        Finally

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Save the current application version information to the XML file.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function WriteApplicationInfo(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' Writes the running application's product name and its four version parts as separate
        ' text elements.
        writer.WriteStartElement("Info", "http://www.zallalor.com")
        Dim major As Integer = My.Application.Info.Version.Major
        Dim minor As Integer = My.Application.Info.Version.Minor
        Dim build As Integer = My.Application.Info.Version.Build
        Dim revision As Integer = My.Application.Info.Version.Revision

        writer.WriteElementString("application", My.Application.Info.ProductName)
        writer.WriteElementString("versionMajor", CType(major, String))
        writer.WriteElementString("versionMinor", CType(minor, String))
        writer.WriteElementString("versionBuild", CType(build, String))
        writer.WriteElementString("versionRevision", CType(revision, String))
        writer.WriteEndElement() ' </Info>

        ' The writer is returned so callers can assign it back, as SaveDocument does.
        Return writer
    End Function

    ''' <summary>
    ''' Embeds the first page's 155 by 200 thumbnail as Base64 text. A document with no pages, or a
    ''' thumbnail that cannot be made, gets no Thumbnail element at all.
    ''' </summary>
    Private Function WriteDocumentThumbnail(ByVal writer As XmlTextWriter) As XmlTextWriter
        Dim firstPage As Page = Me.GetDocumentPage()
        If firstPage Is Nothing Then Return writer

        ' Save the XML of the image as a base64 string.
        Dim image As Image = ImageUtilities.GetDocumentThumbnail(firstPage, 155, 200)
        If Not image Is Nothing Then
            writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
            writer.WriteElementString("image", ImageUtilities.ImageToBase64String(image))
            writer.WriteEndElement() ' </Thumbnail>
        End If

        Return writer
    End Function

#End Region

#Region " Public Methods - Document Elements "

    ''' <summary>
    ''' Check the doc for inactive activities.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HasInactiveActivities() As Boolean
        ' Returns True as soon as any exercise set anywhere in the document is not an active
        ' activity. Design elements are never checked, and a document with no sections gives
        ' False.
        Dim inactiveActivityFound As Boolean = False
        Dim currentActivity As ExerciseSet = Nothing
        For Each section As Section In Me.DocumentData.Sections
            For Each element As Element In section.DataElements
                If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    currentActivity = CType(element, ExerciseSet)
                    If Not currentActivity.IsActiveActivity Then
                        inactiveActivityFound = True
                        ' This Exit For only leaves the element loop. The flag is tested below to
                        ' leave the section loop as well.
                        Exit For
                    End If
                End If
            Next

            If inactiveActivityFound Then Exit For
        Next

        Return inactiveActivityFound
    End Function

    ''' <summary>
    ''' Gets the active data section, or Nothing if there is none.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireActiveDataSection() As Section
        ' Returns Nothing instead of throwing, both for an empty document and for an
        ' ActiveDataSectionIndex that no longer fits the list.
        Dim activeSection As Section
        If Me.DocumentData.Sections.Count < 1 Then
            activeSection = Nothing
        Else
            Try
                activeSection = Me.DocumentData.Sections(Me.DocumentData.ActiveDataSectionIndex)
            Catch ex As ArgumentOutOfRangeException
                ' An index beyond the list raises ArgumentOutOfRangeException here, and that is
                ' turned into Nothing.
                activeSection = Nothing
            End Try
        End If
        Return activeSection
    End Function

    ''' <summary>
    ''' Add Exercise Set To Document.
    ''' </summary>
    ''' <param name="listName"></param>
    ''' <remarks></remarks>
    Public Sub AddExerciseSetElement(ByVal listName As String, ByVal blockMessages As Boolean, ByVal isActive As Boolean, Optional ByVal showAnswerBank As Boolean = False)
        ' Searches the workspace's set references for the first one whose ListName equals
        ' listName. If none matches, nothing is created or added.
        Dim newElement As Element
        For Each setRef As SetReference In My.Forms.FormWorkspace.SetReferences.Items
            If setRef.ListName = listName Then
                ' ClassName must be a type name inside the ZallaLor.MathResourceStudio6 namespace.
                Dim className As String = "ZallaLor.MathResourceStudio6." & setRef.ClassName

                ' The element class is chosen by name at run time. For example, a ClassName
                ' "Sets.AdditionSet" would be created from "<namespace prefix>.Sets.AdditionSet".
                newElement = CType(Utilities.CreateInstance(className), Element)
                newElement.IsActiveActivity = My.Forms.FormWorkspace.GetElementIsActive(setRef)

                If Not newElement Is Nothing Then
                    ' Saved option values are applied before generation, so the first generated
                    ' exercises already use them.
                    LoadElementOptions(newElement, True)
                    If blockMessages Then newElement.BlockMessages = True
                    If showAnswerBank Then newElement.ShowAnswerBank()

                    ' Build the element and add to the page.
                    newElement.ExerciseSetGenerate()
                    ProcessNewElement(newElement)

                    If Not isActive Then
                        ' The isActive argument only controls this notice. The element's own
                        ' active state was set above from the workspace.
                        ShowToastNotification(listName & " activity will print obscured.", 2000)
                    End If

                    ' Stops after the first match, so a duplicate ListName never adds two
                    ' elements.
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Add Design Element.
    ''' </summary>
    ''' <param name="listName"></param>
    Friend Sub AddDesignElement(ByVal listName As String)
        ' Maps the display names from the design list to element classes. Every new element then
        ' goes through the same option loading and insertion path.
        Dim newElement As Element = Nothing

        Select Case listName
            Case "Horizontal Line"
                newElement = New LineElement()
            Case "Text Block"
                newElement = New TextElement()
            Case "Title"
                newElement = New TitleElement()
            Case "Vertical Space"
                newElement = New LineSpaceElement()
            Case "Epigraph"
                newElement = New EpigraphElement()
            Case "Picture" ' Should only show via the Insert Picture button.
                newElement = New ImageElement()
            Case "Title Group"
                newElement = New TitleGroupElement()
            Case "Number Line"
                newElement = New NumberLineElement()
            Case "Fraction Line"
                newElement = New FractionLineElement()
        End Select

        LoadElementOptions(newElement, True)
        ProcessNewElement(newElement)
    End Sub

    ''' <summary>
    ''' Add Picture Design Element.
    ''' </summary>
    ''' <param name="selectedImage"></param>
    Friend Sub AddPictureDesignElement(ByVal selectedImage As Image)
        ' The picture is set before insertion, and FrameHeight is sized from it, so the first
        ' layout already reserves the right height.
        Dim newImageElement As ImageElement = New ImageElement()
        LoadElementOptions(newImageElement, True)
        newImageElement.CurrentImage = selectedImage
        newImageElement.FrameHeight = ImageUtilities.GetImageDisplayHeight(selectedImage)
        ProcessNewElement(newImageElement)
    End Sub

    ''' <summary>
    ''' Add a new element to the active section and select it.
    ''' </summary>
    ''' <param name="newElement"></param>
    Friend Sub ProcessNewElement(ByVal newElement As Element)
        ' Add a section if no sections exist.
        If Me.DocumentData.Sections.Count < 1 Then AddSection(SectionTypeEnumeration.OneColumn)

        ' The section made just above guarantees an active section for this call and the one
        ' below.
        Dim activeSection As Section = AcquireActiveDataSection()
        ' The key is made from the element's Name, so elements of the same kind get rising
        ' numbers, such as "Title 1" then "Title 2".
        newElement.Key = GetElementKey(newElement.Name)
        activeSection.ProcessNewElement(newElement)

        Me.DocumentData.SelectedObject = newElement
        LoadElementPropertyGrid(newElement)

        ' BlockUndoAdd is set only while the active element is built. It is cleared before the
        ' full rebuild below.
        Me.BlockUndoAdd = True
        RefreshActiveElementAndBuild()
        Me.BlockUndoAdd = False

        If newElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
            ' The page index is looked up from the layout just built, so it points at the page
            ' where the new element appears.
            Me.CurrentPageIndex = GetCurrentPageForDesignElement()
        Else
            Me.CurrentPageIndex = GetCurrentPageForDesignElement()
        End If

        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Add a new section after the active section.
    ''' </summary>
    ''' <param name="sectionType"></param>
    Friend Sub AddSection(ByVal sectionType As SectionTypeEnumeration)
        ' A new section is made from the chosen column layout, given its saved options, and placed
        ' just after the active section. It then becomes the active and selected object.
        Dim newSection As Section = Nothing

        Select Case sectionType
            Case SectionTypeEnumeration.OneColumn
                newSection = New OneColumnSection()
            Case SectionTypeEnumeration.TwoColumn
                newSection = New TwoColumnSection()
            Case SectionTypeEnumeration.AutoColumn
                newSection = New AutoColumnSection()
        End Select

        LoadSectionOptions(newSection, True)

        ' In an empty document the section becomes index 0. Otherwise it is inserted after the
        ' active one, and the index is raised so it points at the new section.
        If Me.DocumentData.Sections.Count < 1 Then
            Me.DocumentData.Sections.Add(newSection)
            Me.DocumentData.ActiveDataSectionIndex = 0
        Else
            Me.DocumentData.Sections.InsertAfter(Me.DocumentData.ActiveDataSectionIndex, newSection)
            Me.DocumentData.ActiveDataSectionIndex += 1
        End If

        Dim addedSection As Section = newSection
        Me.DocumentData.SelectedObject = addedSection
        ' The key uses the section's 1-based position. For example, with 2 sections and active
        ' index 0, the new section takes index 1 and a key beginning "Section 2 ", followed by its
        ' ColumnType.
        addedSection.Key = "Section " & (addedSection.Index + 1).ToString & " " & addedSection.ColumnType
        LoadElementPropertyGrid(addedSection)

        ' A new section holds no elements, so only the section layout is rebuilt before the page
        ' is chosen and drawn.
        RefreshNoElementsAndBuild()
        Me.CurrentPageIndex = GetCurrentPageForSection()
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Gets the page number of the first item of the active exercise set.
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCurrentPageForExerciseSet() As Integer
        ' Assumes both an active section and an active element exist. Only the first item is read,
        ' and the loop returns on its first pass.
        Dim activeSection As Section = AcquireActiveDataSection()
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        For Each firstItem As Item In activeElement.Items
            Return firstItem.PageNumber
        Next
        ' An exercise set with no items falls back to page 0.
        Return 0
    End Function

    ''' <summary>
    ''' Gets the page number on which the active element is drawn.
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCurrentPageForDesignElement() As Integer
        ' Walks every page, every segment of the active section and every column, and returns the
        ' first element segment whose index equals the active element index. That is the earliest
        ' page where the element appears, or 0 if no segment is found.
        For Each currentPage As Page In Me.DocumentPages.Pages
            For Each sectionSegment As PageSectionSegment In currentPage.SectionSegments
                If sectionSegment.SectionIndex = Me.DocumentData.ActiveDataSectionIndex Then
                    For Each column As PageSectionColumn In sectionSegment.Columns
                        For Each elementSegment As PageElementSegment In column.ElementSegments
                            ' The active section is looked up again for each segment checked. The
                            ' comparison is by element index within the section, not by object.
                            If elementSegment.DataElementIndex = AcquireActiveDataSection().ActiveDataElementIndex Then Return elementSegment.PageNumber
                        Next
                    Next
                End If
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Gets the page number on which the active section starts.
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCurrentPageForSection() As Integer
        ' Returns the page number of the first segment of the active section, so a section spread
        ' over several pages resolves to its first page. It returns 0 when no segment is found.
        For Each currentPage As Page In Me.DocumentPages.Pages
            For Each sectionSegment As PageSectionSegment In currentPage.SectionSegments
                If sectionSegment.SectionIndex = Me.DocumentData.ActiveDataSectionIndex Then Return sectionSegment.PageNumber
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Gets a numbered key for a new element.
    ''' </summary>
    ''' <param name="elementListName"></param>
    ''' <returns></returns>
    Friend Function GetElementKey(ByVal elementListName As String) As String
        ' Static keeps m between calls on this control. Each call adds one slot to m_setNumbering
        ' and stores the name at position m - 1.
        Static m As Integer
        m += 1
        ReDim Preserve m_setNumbering(m)

        Dim number As Integer
        Dim key As String
        Dim i As Integer
        Dim count As Integer

        ' Names are never taken out of the list, so a number counts every earlier request for that
        ' name, including ones since deleted or pasted. For example, calls for "Title", "Text
        ' Block" and "Title" yield "Title 1", "Text Block 1" and "Title 2".
        m_setNumbering(m - 1) = elementListName
        For i = 0 To m_setNumbering.Length - 1
            If m_setNumbering(i) = elementListName Then
                count += 1
                ' After the loop, number holds the total count of matches, which includes the name
                ' just stored.
                number = count
            End If
        Next

        key = elementListName & " " & CStr(number)
        Return key
    End Function

    ''' <summary>
    ''' Cut Selected Object, then remove.
    ''' </summary>
    ''' <returns>Cloned DocObject.</returns>
    Friend Function CutSelectedObject() As DocObject
        Dim section As Section = Me.AcquireActiveDataSection()
        If Me.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            ' The clone is taken before DeleteObject removes and disposes the original, so the
            ' returned object stays usable for a later paste.
            Dim clonedSection As Section = CType(section.Clone(), Section)
            DeleteObject()
            Return clonedSection
        Else
            Dim element As Element = section.AcquireActiveDataElement()
            Dim clonedElement As Element = CType(element.Clone(), Element)
            DeleteObject()
            Return clonedElement
        End If
    End Function

    ''' <summary>
    ''' Copy Selected Object.
    ''' </summary>
    ''' <returns>Cloned DocObject.</returns>
    Friend Function CopyActiveObject() As DocObject
        ' Returns Nothing when the document has no sections. Otherwise it returns a clone, so
        ' later edits to the document do not change the copied object.
        Dim activeSection As Section = Me.AcquireActiveDataSection()

        If activeSection Is Nothing Then Return Nothing

        If Me.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            Return CType(activeSection.Clone(), Section)
        Else
            Dim element As Element = activeSection.AcquireActiveDataElement()
            Return CType(element.Clone(), Element)
        End If
    End Function

    ''' <summary>
    ''' Paste Clone Cliboard Object Into Documnet.
    ''' </summary>
    ''' <param name="clipboardObject"></param>
    ''' <param name="position"></param>
    Friend Sub PasteObject(ByVal clipboardObject As DocObject, ByVal position As PastePositionEnumeration)
        ' Paste on an empty clipboard does nothing, and the wait cursor is never set.
        If clipboardObject Is Nothing Then Return

        Cursor.Current = Cursors.WaitCursor

        If clipboardObject.ObjectType = ObjectTypeEnumeration.Section Then
            Dim section As Section = CType(clipboardObject, Section)
            ' The clipboard object is cloned again on every paste, so one cut or copy can be
            ' pasted any number of times as separate objects.
            Dim clonedSection As Section = CType(section.Clone(), Section)
            SetupAfterClone({clonedSection})

            ' PasteAfter follows the same placement rules as AddSection.
            If position = PastePositionEnumeration.PasteAfter Then
                If Me.DocumentData.Sections.Count < 1 Then
                    Me.DocumentData.Sections.Add(clonedSection)
                    Me.DocumentData.ActiveDataSectionIndex = 0
                Else
                    Me.DocumentData.Sections.InsertAfter(Me.DocumentData.ActiveDataSectionIndex, clonedSection)
                    Me.DocumentData.ActiveDataSectionIndex += 1
                End If
            Else
                ' Paste-before leaves the active index unchanged, so the section read back at that
                ' index next is treated as the pasted one.
                Me.DocumentData.Sections.InsertBefore(Me.DocumentData.ActiveDataSectionIndex, clonedSection)
            End If

            Dim clonedActiveSection As Section = AcquireActiveDataSection()
            Me.DocumentData.SelectedObject = clonedActiveSection
            ' The first element of the pasted section becomes active, if it has any elements, so
            ' later element commands have a target.
            If clonedActiveSection.DataElements.Count > 0 Then clonedActiveSection.ActiveDataElementIndex = 0
            clonedActiveSection.Key = "Section " & (clonedActiveSection.Index + 1).ToString & " " & clonedActiveSection.ColumnType
            LoadElementPropertyGrid(clonedActiveSection)

            ' Build the element and add to the page.
            RefreshAllElementsAndBuild()
            Me.CurrentPageIndex = GetCurrentPageForSection()
            DrawPage(CurrentPageIndex)
        Else

            ' Add a section if no sections exist.
            If Me.DocumentData.Sections.Count < 1 Then AddSection(SectionTypeEnumeration.OneColumn)

            Dim section As Section = AcquireActiveDataSection()
            Dim element As Element = CType(clipboardObject, Element)
            Dim clonedElement As Element = CType(element.Clone(), Element)
            ' The cloned element is rebuilt for the current page inside width, so content copied
            ' under other page settings fits this document.
            clonedElement.SetupAfterOpen(DocumentPages.PageInsideWidth)
            ' A fresh key is issued, so a pasted element never shares a key number with its
            ' source.
            clonedElement.Key = GetElementKey(clonedElement.Name)
            section.PasteNewElement(clonedElement, position)

            Me.DocumentData.SelectedObject = clonedElement
            LoadElementPropertyGrid(clonedElement)

            ' Build the element and add to the page.
            RefreshAllElementsAndBuild()

            If clonedElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                ' Exercise sets are located by their first item's page. Other elements are located
                ' by their element segment.
                Me.CurrentPageIndex = GetCurrentPageForExerciseSet()
            Else
                Me.CurrentPageIndex = GetCurrentPageForDesignElement()
            End If

            DrawPage(CurrentPageIndex)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Remove Currently Selected Object.
    ''' </summary>
    Friend Sub DeleteObject()
        ' With nothing selected, nothing is removed and the layout is not rebuilt.
        If Me.DocumentData.SelectedObject Is Nothing Then Exit Sub

        If Me.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            ' A removed section is not disposed here. Only removed elements are disposed, in the
            ' other branch.
            Dim index As Integer = Me.DocumentData.ActiveDataSectionIndex
            Me.DocumentData.Sections.RemoveItemAt(index)

            ' The selection moves to the section that now holds the same index, or to the new last
            ' section. For example, deleting index 2 of 3 leaves 2 sections, so index becomes 1.
            ' Deleting the only section gives -1 and clears the selection.
            If Me.DocumentData.Sections.Count - 1 < index Then index = Me.DocumentData.Sections.Count - 1
            If index > -1 Then
                Me.DocumentData.ActiveDataSectionIndex = index
                Dim activeSection As Section = Me.AcquireActiveDataSection()

                ' The selection passes to that section's active element when it has one, and
                ' otherwise to the section itself, with its key renumbered for its new position.
                If activeSection.DataElements.Count > 0 Then
                    Dim element As Element = activeSection.AcquireActiveDataElement()
                    Me.DocumentData.SelectedObject = element
                    LoadElementPropertyGrid(element)
                Else
                    Me.DocumentData.SelectedObject = activeSection
                    activeSection.Key = "Section " & (activeSection.Index + 1).ToString & " " & activeSection.ColumnType
                    LoadElementPropertyGrid(activeSection)
                End If
            Else
                DocumentData.SelectedObject = Nothing
                LoadElementPropertyGrid(Nothing)
            End If

        Else
            Dim activeSection As Section = Me.AcquireActiveDataSection()
            ' The active element is read before removal, because the index is reused afterwards to
            ' pick its neighbour.
            Dim index As Integer = activeSection.ActiveDataElementIndex
            Dim element As Element = activeSection.AcquireActiveDataElement()
            activeSection.DataElements.RemoveItemAt(index)
            element.Dispose()

            ' The same clamping as for sections applies. When the last element goes, the section
            ' itself becomes the selected object.
            If activeSection.DataElements.Count - 1 < index Then index = activeSection.DataElements.Count - 1
            If index > -1 Then
                activeSection.ActiveDataElementIndex = index
                element = activeSection.AcquireActiveDataElement()
                Me.DocumentData.SelectedObject = element
                LoadElementPropertyGrid(element)
            Else
                Me.DocumentData.SelectedObject = activeSection
                LoadElementPropertyGrid(activeSection)
            End If
        End If

        ' Redraw the page (after updating the total page count and renumbering).
        RefreshAllElementsAndBuild()
    End Sub

#End Region

#Region "Move Elements"

    ''' <summary>
    ''' Moves element up one row within its site.
    ''' </summary>
    Public Sub MoveItemUp()
        ' Assumes an active section exists. MoveElementUp returning False means nothing moved, and
        ' then nothing is refreshed.
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If activeSection.MoveElementUp() Then
            Try
                ' The moved element is a clone: its exercises are rebuilt on the data its set saves,
                ' as after Paste.
                activeSection.AcquireActiveDataElement().SetupAfterOpen(DocumentPages.PageInsideWidth)
                ' Refresh after successfully moving the object.
                Me.DocumentData.SelectedObject = activeSection.AcquireActiveDataElement()
                ' The grid is reloaded and the layout rebuilt before the page lookup, because the
                ' lookup reads the rebuilt layout.
                LoadElementPropertyGrid(Me.DocumentData.SelectedObject)
                RefreshAllElementsAndBuild()

                If Me.DocumentData.SelectedObject.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Me.CurrentPageIndex = GetCurrentPageForExerciseSet()
                Else
                    Me.CurrentPageIndex = GetCurrentPageForDesignElement()
                End If

                DrawPage(CurrentPageIndex)
                ' The move buttons are updated last, after the element's new position is known.
                My.Forms.FormWorkspace.UpdateMoveButtons()
            Catch ex As NullReferenceException
                ' In the event that the item cannot be found.
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moves element down one row within its site.
    ''' </summary>
    Public Sub MoveItemDown()
        ' The same steps as MoveItemUp, but without its NullReferenceException guard.
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If activeSection.MoveElementDown Then
            activeSection.AcquireActiveDataElement().SetupAfterOpen(DocumentPages.PageInsideWidth)
            ' Refresh after successfully moving the object.

            Me.DocumentData.SelectedObject = activeSection.AcquireActiveDataElement()
            LoadElementPropertyGrid(Me.DocumentData.SelectedObject)
            RefreshAllElementsAndBuild()

            If Me.DocumentData.SelectedObject.ElementType = ElementTypeEnumeration.ExerciseSet Then
                Me.CurrentPageIndex = GetCurrentPageForExerciseSet()
            Else
                Me.CurrentPageIndex = GetCurrentPageForDesignElement()
            End If

            DrawPage(CurrentPageIndex)
            My.Forms.FormWorkspace.UpdateMoveButtons()
        End If
    End Sub

#End Region

#Region " Generate Activity Sets "

    ''' <summary>
    ''' Generate a new set for the active exercise set.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub GenerateSet()
        ' Regenerates only the active element, and only when it is an exercise set. Without an
        ' active section or element it does nothing except set and reset the cursor.
        Cursor.Current = Cursors.WaitCursor
        Dim activeSection As Section = Me.AcquireActiveDataSection
        If Not activeSection Is Nothing Then
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()
            If Not activeElement Is Nothing Then
                If activeElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim activeExerciseSet As ExerciseSet = CType(activeElement, ExerciseSet)
                    activeExerciseSet.ExerciseSetGenerate()
                    ' Only the active element's layout is rebuilt, unlike GenerateSets, which
                    ' rebuilds everything.
                    RefreshActiveElementAndBuild()
                End If
            End If
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Generate a set for all activities in the document.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub GenerateSets()
        ' Every exercise set in every section gets new exercises first, then one full rebuild lays
        ' them all out together instead of rebuilding after each set.
        Cursor.Current = Cursors.WaitCursor
        For Each section As Section In Me.DocumentData.Sections
            For Each element As Element In section.DataElements
                If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim activeExerciseSet As ExerciseSet = CType(element, ExerciseSet)
                    activeExerciseSet.ExerciseSetGenerate()
                End If
            Next
        Next
        ' Build the element and add to the page.
        RefreshAllElementsAndBuild()
        ' The cursor is set back by hand, so an exception during generation leaves the wait cursor
        ' showing.
        Cursor.Current = Cursors.Default
    End Sub

#End Region

End Class
