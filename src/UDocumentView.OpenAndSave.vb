' Loads, sets up and saves the document shown in the view, using XML for both document files and
' section option templates. Open parses the whole file into an XmlDocument, then walks its Info,
' Properties and Sections elements in that order. ReadSections and ReadElements build section and
' element objects by matching element names, and any unmatched element name is turned into a full
' class name for Utilities.CreateInstance. SetupAfterOpenFromFile prepares loaded elements and
' selects the first one, while SetupNewDocument fills an empty document from the application
' settings. Save writes through SaveDocument to the current path and falls back to the save-as
' dialog when there is no path or the file cannot be created; a successful save ends in
' UpdateAfterSave.
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations

Partial Public Class UDocumentView
    Inherits UserControl

#Region "Fields"

#End Region

#Region "Methods: LoadSectionOptions, SetupNewDocument, LoadDocumentProperties, LoadDefaultHeaderProperties, LoadDefaultFooterProperties, SetupAfterOpenFromFile, Open, ReadApplicationInfo, ReadDocumentProperties, ReadSections, ReadElements, GetExerciseSet, HandleClassNameChanges, Save, TrySaveAs, UpdateAfterSave, SaveAs"

    ''' <summary>Load default XML template options if any, depending on the section type.</summary>
    ''' <param name="newSection"></param>
    ''' <param name="saveBeforeLoad"></param>
    Private Sub LoadSectionOptions(newSection As section, saveBeforeLoad As Boolean)

        ' Item options are written out first only when the caller asks for it and the save-options
        ' check box is also ticked.
        If saveBeforeLoad Then
            If CheckBoxItemSaveOptions.Checked Then
                SaveItemOptions()
            End If
        End If

        Dim optionsFileName As String = String.Empty
        Dim optionsStream As FileStream
        Dim xmlOptions As New XmlDocument
        Dim navigator As XPathNavigator
        Dim nodeIterator As XPathNodeIterator
        Dim optionsName As String = String.Empty
        ' The file name is the lowercased enum name, so a OneColumn section reads
        ' "\onecolumn.xml". A type outside these three cases leaves optionsName empty, so the path
        ' is the data folder itself; File.Exists returns False for a folder, and the method exits
        ' below.
        Select Case newSection.SectionType
            Case SectionTypeEnumeration.OneColumn
                optionsName = "\" & SectionTypeEnumeration.OneColumn.ToString.ToLower(CultureInfo.InvariantCulture) & ".xml"
            Case SectionTypeEnumeration.TwoColumn
                optionsName = "\" & SectionTypeEnumeration.TwoColumn.ToString.ToLower(CultureInfo.InvariantCulture) & ".xml"

            Case SectionTypeEnumeration.AutoColumn
                optionsName = "\" & SectionTypeEnumeration.AutoColumn.ToString.ToLower(CultureInfo.InvariantCulture) & ".xml"
        End Select
        optionsFileName = FileUtilities.AcquireApplicationDataPath & optionsName

        If Not (File.Exists(optionsFileName)) Then Exit Sub

        Try
            ' FileShare.None keeps other processes off the file while it is read. Every open
            ' failure caught below ends the method and leaves the section's options as they were.
            optionsStream = File.Open(optionsFileName, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex As ArgumentNullException
            Exit Sub
        Catch ex As ArgumentOutOfRangeException
            Exit Sub
        Catch ex As ArgumentException
            Exit Sub
        Catch ex As UnauthorizedAccessException
            Exit Sub
        Catch ex As NotSupportedException
            Exit Sub
        Catch ex As DirectoryNotFoundException
            Exit Sub
        Catch ex As PathTooLongException
            Exit Sub
        Catch ex As FileNotFoundException
            Exit Sub
        Catch ex As IOException
            Exit Sub
        End Try

        Try
            xmlOptions.Load(optionsStream)
        Catch ex As XmlException
            ' The stream is closed on this early exit, just as it is at the end of the method.
            optionsStream.Close()
            Exit Sub
        End Try
        navigator = xmlOptions.CreateNavigator

        ' The expected shape is Options, then one wrapper child, then the parameter elements. The
        ' two MoveNext and SelectChildren steps below descend those two levels, taking only the
        ' first element at each level.
        nodeIterator = navigator.SelectDescendants("Options", "http://www.zallalor.com", True)

        ' Select the child element.
        nodeIterator.MoveNext()
        nodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
        ' Select the child element (parameters and their values!), and pass control to ReadOptions().
        nodeIterator.MoveNext()
        nodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)

        ' ReadOptions is skipped when the wrapper has no parameter elements.
        If nodeIterator.Count > 0 Then newSection.ReadOptions(nodeIterator)

        optionsStream.Close()
    End Sub

    ''' <summary>Setup application document view to edit new document.</summary>
    Friend Sub SetupNewDocument()
        ' Document properties and the default header and footer must be in DocumentData before the
        ' DocumentPages copies are cloned from them further down.
        LoadDocumentProperties()

        LoadDefaultHeaderProperties()
        LoadDefaultFooterProperties()

        LoadGlobalPrintProperties()

        AddHandlers()
        SetPrinterAndPageSettings()

        ' The document gets a clone of the application's background settings, not the settings
        ' object itself.
        DocumentData.Properties.MyBackgroundProperties =
            CType(FormWorkspace.AppSettings.MyBackgroundProperties.Clone, BackgroundProperties)

        DocumentPages.FilePath = FilePath
        DocumentPages.FileName = FileName

        ' DocumentPages receives clones of the header and footer settings, while ConstructHeader
        ' and ConstructFooter below are given DocumentData's own instances.
        DocumentPages.MyHeaderProperties = CType(DocumentData.Properties.MyHeaderProperties.Clone, HeaderProperties)
        DocumentPages.MyFooterProperties = CType(DocumentData.Properties.MyFooterProperties.Clone, FooterProperties)

        DocumentPages.ConstructHeader(DocumentData.Properties.MyHeaderProperties)

        DocumentPages.ConstructFooter(DocumentData.Properties.MyFooterProperties)

        ' One empty page is added so that DrawPage(0) has a page to draw.
        DocumentPages.AddNewPage()

        DrawPage(0)

        ' UndoRedo is handed the document only after all of the setup above, so its current state
        ' is the finished new document.
        UndoRedo.SetCurrent(DocumentData)
    End Sub

    ''' <summary>
    ''' Copies the application's key colour and numbering setting into the document; in this file it
    ''' is called only for new documents.
    ''' </summary>
    Private Sub LoadDocumentProperties()
        DocumentData.Properties.MyKeyColor = FormWorkspace.AppSettings.KeyColor
        DocumentData.Properties.Numbering = FormWorkspace.AppSettings.Numbering
    End Sub

    ''' <summary>
    ''' The document takes a clone of the application's default header, not the settings object
    ''' itself; the footer below is handled the same way.
    ''' </summary>
    Private Sub LoadDefaultHeaderProperties()
        DocumentData.Properties.MyHeaderProperties =
            CType(FormWorkspace.AppSettings.DefaultDocumentHeaderProperties.Clone, HeaderProperties)
    End Sub

    Private Sub LoadDefaultFooterProperties()
        DocumentData.Properties.MyFooterProperties =
            CType(FormWorkspace.AppSettings.DefaultDocumentFooterProperties.Clone, FooterProperties)
    End Sub

    ''' <summary>
    ''' Prepares a loaded document for editing. Each element in each section gets its key from its
    ''' name and is set up for the page's inside width. Then the first section becomes active, and
    ''' its first element, if any, is selected and shown in the property grid.
    ''' </summary>
    Friend Sub SetupAfterOpenFromFile()
        PictureBoxDocument.Hide()

        SetPrinterAndPageSettings()

        AddHandlers()

        For Each dataSection As section In DocumentData.Sections
            For Each dataElement As element In dataSection.DataElements
                dataElement.Key = GetElementKey(dataElement.Name)
                dataElement.SetupAfterOpen(DocumentPages.PageInsideWidth)
            Next
        Next
        ' With no sections, neither the active index nor the selection is changed here. When the
        ' first section has no elements, the section itself becomes the selected object and the
        ' property grid is not loaded.
        If DocumentData.Sections.Count > 0 Then
            ' This is set to 0 whatever index ReadSections left behind, which is that of the last
            ' section read.
            DocumentData.ActiveDataSectionIndex = 0
            Dim dataSection As section = AcquireActiveDataSection()
            If dataSection.DataElements.Count > 0 Then
                dataSection.ActiveDataElementIndex = 0
                Dim dataElement As element = dataSection.AcquireActiveDataElement()
                DocumentData.SelectedObject = dataElement
                LoadElementPropertyGrid(dataElement)
            Else
                DocumentData.SelectedObject = dataSection
            End If
        End If

        RefreshAllElementsAndBuild()
        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Returns True once the file is parsed and its blocks are read. Returns False when the file
    ''' cannot be opened even read-only, when the XML is malformed, or when ReadApplicationInfo
    ''' returns False. Every False return happens before any properties or sections reach
    ''' DocumentData.
    ''' </summary>
    Public Function Open(filePath As String, isTemplate As Boolean) As Boolean

        Dim documentStream As FileStream = Nothing
        Dim openMode As String

        ' m_isTemplate is set before any check, so it keeps the new value even when the open
        ' fails.
        m_isTemplate = isTemplate
        ' Open file stream in ReadWrite mode.
        openMode = Utilities.OpenFileStreamReadWrite(documentStream, filePath)

        ' An empty string from the helper means the stream was opened. Any other string is the
        ' failure reason, which is shown to the user if the read-only attempt also fails.
        If openMode <> String.Empty Then
            ' If ReadWrite failed, try ReadOnly.
            openMode = Utilities.OpenFileStreamReadOnly(documentStream, filePath)
            If openMode <> String.Empty Then
                Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened & " " & openMode)
                Return False
            End If
        End If

        Dim xmlDoc As New XmlDocument
        ' Only XmlException is caught here. Load reads the whole file, so the stream is closed
        ' here whatever happens.
        Try : xmlDoc.Load(documentStream)

        Catch ex As XmlException
            Utilities.ShowWarningMessage(
                My.Resources.MessageDocumentFileCannotBeOpened & " " & ex.Message & " " & ex.StackTrace)
            Return False

        Finally
            documentStream.Close()
        End Try

        Dim navigator As XPathNavigator = xmlDoc.CreateNavigator
        ' The three blocks below follow one pattern. Each finds the first element of that name in
        ' the document namespace at any depth, steps onto it, and passes its child elements to the
        ' matching reader. A block with no child elements is skipped.
        Dim iterator As XPathNodeIterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' Select the child element (application info and their values!) and pass control to ReadApplicationInfo().
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        If iterator.Count > 0 Then
            ' A False result stops the load before properties or sections are read.
            If Not ReadApplicationInfo(iterator) Then Return False
        End If

        iterator = navigator.SelectDescendants("Properties", "http://www.zallalor.com", True)

        ' Select the child element (document properties and their values!) and pass control to ReadDocumentProperties().
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        If iterator.Count > 0 Then ReadDocumentProperties(iterator)

        iterator = navigator.SelectDescendants("Sections", "http://www.zallalor.com", True)

        ' Select the child element (section elements and their data elements) and pass control to ReadSections().
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        ' isTemplate is passed down so that design-group elements can be flagged as template
        ' content.
        If iterator.Count > 0 Then ReadSections(iterator, isTemplate)

        Return True
    End Function

    ''' <summary>
    ''' Only consumes the iterator. As written, every child name, known or not, falls through, and
    ''' True is returned.
    ''' </summary>
    Private Shared Function ReadApplicationInfo(iterator As XPathNodeIterator) As Boolean
        While iterator.MoveNext()
            Select Case iterator.Current.Name
                Case "application" ' Ignore.
                Case "versionMajor" ' Ignore.
                Case "versionMinor" ' Ignore.
                Case "versionBuild" ' Ignore.
                Case "versionRevision" ' Ignore.
                Case Else ' Error.
            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Both readers receive the same iterator over the Properties children: DocumentData's
    ''' properties first, then the page print settings.
    ''' </summary>
    Private Sub ReadDocumentProperties(iterator As XPathNodeIterator)
        DocumentData.Properties.ReadProperties(iterator)
        DocumentPages.PrintSettings.ReadProperties(iterator)
    End Sub

    ''' <summary>
    ''' Builds one section per child of Sections. The section class is picked from the element name,
    ''' the section reads itself, and then its Elements children are read. Each finished section is
    ''' appended to DocumentData.Sections and made active, so the last section read ends up active.
    ''' </summary>
    Friend Sub ReadSections(iterator As XPathNodeIterator, isTemplate As Boolean)
        ' Iterate through each section and its controls to gather them. Note that collapsible groups also have their
        ' subordinate controls read from file through the elements's read method.
        Dim myIterator As XPathNodeIterator
        Dim iterator2 As XPathNodeIterator
        Dim sectionName As String = String.Empty
        Dim newSection As section = Nothing
        While iterator.MoveNext ' Get each section and its elements.
            ' Select the child section.
            myIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            sectionName = myIterator.Current.Name

            ' Old and current names map to the same class. Any unrecognized name falls back to a
            ' one-column section instead of being skipped.
            Select Case sectionName
                Case "SectionOneColumn", "OneColumn"
                    ' To handle renamed class(es) during development.
                    newSection = New OneColumnSection
                Case "SectionTwoColumn", "TwoColumn"
                    newSection = New TwoColumnSection
                Case "SectionAutoFlow", "AutoColumn"
                    newSection = New AutoColumnSection
                Case Else
                    newSection = New OneColumnSection
            End Select
            ' Let the section's read method read its own properties.
            newSection.ReadElement(myIterator)

            ' Then, select the elements of this section and pass control to ReadElements, which will, in turn read
            ' the generic element properties and look for more elements inside design groups (epigraphs and titles),
            ' create the appropriate data element, and call its read method.
            iterator2 = myIterator.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            ' Only the first Elements element found under the section is read. Elements at this
            ' level are never design-group members, hence the False passed below.
            iterator2.MoveNext()
            iterator2 = iterator2.Current.SelectChildren(XPathNodeType.Element)
            If iterator2.Count > 0 Then ReadElements(iterator2, newSection, False, isTemplate)

            DocumentData.Sections.Add(newSection)
            DocumentData.ActiveDataSectionIndex = newSection.Index
        End While
    End Sub

    ''' <summary>
    ''' Creates one element per child node, matching known names directly and passing any other name
    ''' to GetExerciseSet. A child whose name yields Nothing is skipped. Only epigraph-style and
    ''' title-group elements receive the design-group and template flags.
    ''' </summary>
    Friend Sub ReadElements(myIterator As XPathNodeIterator, newSection As section, isDesignGroup As Boolean,
                            isTemplate As Boolean)
        Dim newElement As element = Nothing
        Dim iterator As XPathNodeIterator
        Dim elementName As String = String.Empty

        While myIterator.MoveNext
            elementName = myIterator.Current.Name

            Select Case elementName
                Case "LineElement"
                    newElement = New LineElement
                Case "TextBlockElement"
                    newElement = New TextElement
                Case "TitleElement"
                    newElement = New TitleElement
                Case "ImageElement"
                    newElement = New ImageElement
                Case "EpigraphElement", "QuoteElement", "CustomTextElement"
                    newElement = New EpigraphElement
                    newElement.IsDesignGroup = isDesignGroup
                    newElement.IsTemplate = isTemplate
                Case "LineSpace", "LineSpaceElement"
                    newElement = New LineSpaceElement
                Case "NumberLineElement"
                    newElement = New NumberLineElement
                Case "FractionLineElement"
                    newElement = New FractionLineElement
                Case "TitleGroupElement"
                    newElement = New TitleGroupElement
                    newElement.IsDesignGroup = isDesignGroup
                    newElement.IsTemplate = isTemplate
                Case Else
                    newElement = GetExerciseSet(elementName)
            End Select

            If newElement IsNot Nothing Then
                ' Everything checks out, so read the element properties.
                iterator = myIterator.Current.SelectDescendants(elementName, "http://www.zallalor.com", True)
                newElement.ReadElement(iterator)
                newSection.DataElements.Add(newElement)
            End If
        End While
    End Sub

#Region "Private methods used during file read operations to instantiate elements by string name."

    ''' <summary>
    ''' Turns a stored element name into an exercise instance. Three graphing names are remapped,
    ''' other names are kept as stored, the product namespace is prefixed, and the instance is
    ''' created by name. "Graphing.LineGraphs" becomes
    ''' "ZallaLor.MathResourceStudio6.GraphPaper.LineGraphs", and its menu state is looked up with
    ''' "GraphPaper.LineGraphs", without the prefix.
    ''' </summary>
    Private Shared Function GetExerciseSet(className As String) As Element
        ' The comparison is case-insensitive. For example, "Graphing.BarGraphs" becomes
        ' "ZallaLor.MathResourceStudio6.GraphPaper.BarGraphs".
        Select Case className.ToLower
            Case "graphing.linegraphs"
                className = "GraphPaper.LineGraphs"
            Case "graphing.bargraphs"
                className = "GraphPaper.BarGraphs"
            Case "graphing.xygraphs"
                className = "GraphPaper.XYGraphs"
        End Select

        ' Category 2: Create instance on the fly.
        Dim fullClassName As String = "ZallaLor.MathResourceStudio6." & className
        fullClassName = HandleClassNameChanges(fullClassName)

        ' If CreateInstance gives back Nothing, Nothing is returned, and ReadElements skips that
        ' node.
        Dim myElement As Element = CType(Utilities.CreateInstance(fullClassName), Element)

        ' Set the menu enabled state.
        If myElement IsNot Nothing Then myElement.IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(className)

        Return myElement
    End Function

    ''' <summary>
    ''' Returns the input unchanged unless it equals the one listed name, in which case the mapped
    ''' name is returned.
    ''' </summary>
    Private Shared Function HandleClassNameChanges(className As String) As String
        ' Category 3: Handle renamed classes.
        Select Case className
            Case "ZallaLor.MathResourceStudio.MultipleOperations"
                Return "ZallaLor.MathResourceStudio.AdvancedOps.MultipleOperations"
        End Select
        Return className
    End Function

#End Region

    ''' <summary>
    ''' Writes to the current path when one is set. An empty path or the literal "My File Path" goes
    ''' straight to the save-as dialog, and any file-creation failure caught below also falls back
    ''' to it. The result is that of whichever save ran.
    ''' </summary>
    Friend Function Save() As Boolean
        If FilePath = String.Empty OrElse FilePath = "My File Path" Then
            Save = TrySaveAs()
        Else
            Try
                ' File path and name are known, attempt save. The stream is closed before the
                ' save-as dialog opens or the view is updated below.
                Using documentStream As FileStream = File.Create(FilePath)
                    Save = SaveDocument(documentStream)
                End Using

            Catch ex As ArgumentNullException
                Save = TrySaveAs()
            Catch ex As ArgumentException
                Save = TrySaveAs()
            Catch ex As UnauthorizedAccessException
                Save = TrySaveAs()
            Catch ex As NotSupportedException
                Save = TrySaveAs()
            Catch ex As DirectoryNotFoundException
                Save = TrySaveAs()
            Catch ex As PathTooLongException
                Save = TrySaveAs()
            Catch ex As FileNotFoundException
                Save = TrySaveAs()
            Catch ex As IOException
                Save = TrySaveAs()
            End Try
        End If

        ' UpdateAfterSave runs only on success, so a failed or cancelled save leaves the tab text
        ' and the changed flag untouched.
        If Save Then UpdateAfterSave()
    End Function

    ''' <summary>
    ''' Returns exactly what SaveAs returns.
    ''' </summary>
    Private Function TrySaveAs() As Boolean
        If SaveAs() Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The tab tooltip shows the full path and the tab text shows the file name.
    ''' FormWorkspace.UpdateQatSaveButtons is called last, after the changed flag is cleared.
    ''' </summary>
    Private Sub UpdateAfterSave()
        CType(FormWorkspace.TabControlDocuments.SelectedTab, BaseItem).Tooltip = FilePath
        FormWorkspace.TabControlDocuments.SelectedTab.Text = FileName
        RefreshActiveElementAndBuild()
        DocumentIsChanged = False
        FormWorkspace.UpdateQatSaveButtons()
    End Sub

    ''' <summary>
    ''' Asks for a target .mrd path and writes the document there. Returns False when the dialog is
    ''' cancelled, when the path is already open elsewhere, when the file cannot be created, or when
    ''' SaveDocument fails.
    ''' </summary>
    Friend Function SaveAs() As Boolean
        Dim newFilePath As String = Nothing

        Dim saveDialog As New SaveFileDialog
        saveDialog.InitialDirectory = FileUtilities.AcquireDocumentsDirectory
        saveDialog.AddExtension = True

        saveDialog.Filter = "Math Resource Document (*.mrd)|*.mrd"
        saveDialog.CheckPathExists = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".mrd"
        saveDialog.FileName = FileName
        Dim result As DialogResult = saveDialog.ShowDialog
        If result <> DialogResult.OK Then
            SaveAs = False
            Exit Function
        Else
            If saveDialog.FileName IsNot Nothing Then
                newFilePath = saveDialog.FileName
            Else

                SaveAs = False
                Exit Function
            End If
        End If

        ' The chosen folder becomes the stored documents folder whenever it differs from the one
        ' currently stored.
        If Path.GetDirectoryName(newFilePath) <> FormWorkspace.AppSettings.MyDefaultFolders.Documents Then _
            FormWorkspace.AppSettings.MyDefaultFolders.Documents = Path.GetDirectoryName(newFilePath)

        saveDialog.Dispose()

        ' Saving again to the document's own path skips this check. Any other path reported open
        ' by FormWorkspace.IsOpen makes the save return False without writing.
        If newFilePath <> FilePath Then If FormWorkspace.IsOpen(newFilePath) Then Return False

        Dim documentStream As FileStream = Nothing

        Try
            ' Create or overwrite file.
            documentStream = File.Create(newFilePath)

        Catch ex As ArgumentNullException
            Return False
        Catch ex As ArgumentException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        Catch ex As NotSupportedException
            Return False
        Catch ex As DirectoryNotFoundException
            Return False
        Catch ex As PathTooLongException
            Return False
        Catch ex As FileNotFoundException
            Return False
        Catch ex As IOException
            Return False
        End Try
        Try
            If Not SaveDocument(documentStream) Then Return False

            ' The new path and name are recorded only after SaveDocument succeeds, so a failed
            ' save keeps the document tied to its previous file.
            FilePath = newFilePath
            FileName = FileUtilities.GetFileNameFromPath(newFilePath)
            RecentDocumentUtilities.AddToRecentDocuments(FilePath)
            UpdateAfterSave()

            Return True
        Finally
            ' The stream is released even when SaveDocument throws. Closing a stream whose writing
            ' failed fails again, and that error must not replace the value being returned.
            Try
                If documentStream IsNot Nothing Then documentStream.Dispose()
            Catch ex As IOException
            End Try
        End Try
    End Function

#End Region

End Class
