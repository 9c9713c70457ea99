' Saves the active data section as an XML design-group file in a "Design Objects" folder under the
' user's documents folder. It also loads such a file back by inserting its section after the
' active section, then rebuilding and redrawing. Saving renders a thumbnail of the active
' section's segment on the current page for a naming dialog, then writes application info, the
' section's XML and a smaller Base64 thumbnail. Drawing paints the current page into the picture
' box's bitmap through the shared Graphics field m_myGraphics, which DrawPage creates only when no
' image exists and DrawPageWithResize always replaces. Page setup copies the workspace printer
' settings, matches the stored paper size and margins, writes the printable area back into the
' document's print settings and resizes the pages; the page setup dialog runs that chain and then
' rebuilds and redraws.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio6.DocData
Imports System.Xml
Imports System.Xml.XPath
Imports DevComponents.DotNetBar

Partial Public Class UDocumentView
    Inherits UserControl

#Region "Members"

#End Region

#Region "Xml Design Group"
    ''' <summary>
    ''' Saves designs to xml files
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveDesignGroup() As Boolean
        Dim path As String
        path = FileUtilities.AcquireValriTecDocumentsFolder() + "\Design Objects"
        ' The folder is created only when it is missing. Each listed exception shows the same
        ' warning with its own message and ends the save with False before any dialog appears.
        If Not Directory.Exists(path) Then
            Try
                Directory.CreateDirectory(path)
            Catch uae As UnauthorizedAccessException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " + uae.Message)
                Return False
            Catch ne As NotSupportedException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " + ne.Message)
                Return False
            Catch ae As ArgumentException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " + ae.Message)
                Return False
            Catch pe As PathTooLongException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " + pe.Message)
                Return False
            Catch dne As DirectoryNotFoundException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " + dne.Message)
                Return False
            Catch ioe As IOException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " + ioe.Message)
                Return False
            End Try
        End If

        Dim thumbnail As System.Drawing.Image = Nothing
        ' Zoom is a percentage, so a zoom of 150 gives a factor of 1.5 for the thumbnail renderer.
        Dim zoomFactor = CDec(Me.Zoom * 0.01)

        ' With no segments on the current page there is nothing to render, so the design gallery
        ' button is collapsed before the warning.
        If DocumentPages.Pages(Me.CurrentPageIndex).SectionSegments.Count = 0 Then
            FormWorkspace.ButtonItemDesignGallery.Expanded = False
            Utilities.ShowWarningMessage("No section selected.")
            Return False
        End If

        ' Only the first segment on the current page that belongs to the active section is
        ' rendered, at 200 by 200. If none matches, thumbnail stays Nothing and the dialog opens
        ' with no picture.
        For Each ss As PageSectionSegment In DocumentPages.Pages(Me.CurrentPageIndex).SectionSegments
            If ss.SectionIndex = AcquireActiveDataSection().Index Then
                thumbnail = ImageUtilities.GetDesignGroupThumbnail(ss, zoomFactor, 200, 200)
                Exit For
            End If
        Next

        ' Any dialog result other than OK ends the save with False and writes nothing.
        Dim addGroup As New FormAddDesignObject()
        addGroup.PictureBoxThumbnail.Image = thumbnail
        Dim result As DialogResult = addGroup.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            ' The name typed in the dialog is used as the file name unchanged, and creating the
            ' file overwrites an existing design group with the same name.
            Dim fpath As String = path + "\" + addGroup.TextBoxName.Text + ".dsg"
            ' Any failure to create the file shows a warning to the user and returns False.
            Dim fs As FileStream = FileUtilities.OpenFileStreamWrite(fpath, True, "Failed to save the design group.")
            If fs Is Nothing Then Return False

            WriteDesignGroup(fs)
            fs.Close()
            Return True
        Else
            Return False
        End If
    End Function


    Private Sub DeleteDesignGroup(path As String)
        Dim designGroupsFolder As String
        designGroupsFolder = FileUtilities.AcquireValriTecDocumentsFolder() + "\Design Objects"

    End Sub


    ''' <summary>
    ''' Write xml for design groups
    ''' </summary>
    ''' <param name="fs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function WriteDesignGroup(fs As FileStream) As Boolean

        ' Encoding.Unicode makes the file UTF-16, and the output is indented four spaces per
        ' level.
        Dim writer As New XmlTextWriter(fs, Encoding.Unicode)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 4

        writer.WriteStartDocument()
        ' Three comments taken from resources precede the root element.
        writer.WriteComment(My.Resources.TextCompanyWebsite)
        writer.WriteComment(My.Resources.TextCompanyEmail)
        writer.WriteComment(My.Resources.MessageXMLWarning)
        ' The same namespace is used for DesignGroup, Sections and Thumbnail. LoadDesignGroup
        ' searches for Info and Sections in that namespace, so changing it here would stop saved
        ' files from loading.
        writer.WriteStartElement("DesignGroup", "http://www.zallalor.com")
        ' Each helper takes the writer and hands it back, so the variable is reassigned after
        ' every call.
        writer = WriteApplicationInfo(writer)
        writer.WriteStartElement("Sections", "http://www.zallalor.com")
        ' Only the active section is serialized inside Sections. LoadDesignGroup reads the
        ' children of Sections as section elements.
        writer = AcquireActiveDataSection().WriteElement(writer)
        'these are written by an included method
        writer.WriteEndElement()
        ' The thumbnail element, when one is written, follows Sections inside the DesignGroup
        ' root.
        writer = WriteDesignGroupThumbnail(writer)
        writer.WriteEndElement() 'DesignGroup
        writer.WriteEndDocument()
        writer.Flush()
        ' The stream passed in by the caller is closed here, after the writer has been flushed.
        fs.Close()

        Return True
    End Function

    ''' <summary>
    ''' Uses the same segment search as SaveDesignGroup, but at 120 by 120. The loop returns after
    ''' the first matching segment whether or not an image came back, and the Thumbnail element is
    ''' written only when rendering produced one.
    ''' </summary>
    Private Function WriteDesignGroupThumbnail(ByVal writer As XmlTextWriter) As XmlTextWriter
        Dim thumbnail As System.Drawing.Image = Nothing
        Dim zoomFactor = CDec(Me.Zoom * 0.01)

        For Each ss As PageSectionSegment In DocumentPages.Pages(Me.CurrentPageIndex).SectionSegments
            If ss.SectionIndex = AcquireActiveDataSection().Index Then
                thumbnail = ImageUtilities.GetDesignGroupThumbnail(ss, zoomFactor, 120, 120)
                If Not thumbnail Is Nothing Then
                    writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
                    ' The image is stored as Base64 text in an "image" child element.
                    writer.WriteElementString("image", ImageUtilities.ImageToBase64String(thumbnail))
                    writer.WriteEndElement()
                End If 'thumbnail element
                Return writer
            End If
        Next
        Return writer
    End Function


    ''' <summary>
    ''' Design Groups are considered mini-documents. (Although not in their final form as such).
    ''' Therefore, loading a Design Group is almost exactly like loading a document, except
    ''' for the fact that the data section is acquired from the Design group file. This data
    ''' section is then inserted into the current data base structure for the current document
    ''' after the active section.
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadDesignGroup(ByVal filePath As String) As Boolean
        Dim fs As FileStream = Nothing
        ' The flag is set before any file access and is not reset on the failure paths below.
        m_isTemplate = True

        ' An empty error string means the stream opened. Read-write is tried first and read-only
        ' second, so a file that cannot be opened for writing can still be loaded. After the
        ' second failure the warning is shown, and loading goes on only if a stream was still
        ' returned.
        Dim err As String = Utilities.OpenFileStreamReadWrite(fs, filePath)
        If err <> String.Empty Then
            err = Utilities.OpenFileStreamReadOnly(fs, filePath)
            If err <> String.Empty Then
                Utilities.ShowWarningMessage(My.Resources.MessageDesignGroupCannotBeOpened + " " + err)
                If fs Is Nothing Then Return False
            End If
        End If

        Dim doc As New XmlDocument()

        Try
            ' XmlDocument.Load reads the whole stream into memory, so nothing below needs the
            ' file.
            doc.Load(fs)
        Catch xmle As XmlException
            ' On a parse error nothing is added to the document.
            Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " + xmle.Message + " " + xmle.StackTrace)
            Return False
        Finally
            ' Load reads the whole file, so the stream is closed here whatever happens.
            fs.Close()
        End Try

        Dim nav As XPathNavigator = doc.CreateNavigator()
        ' With matchSelf True the search starts at the root. MoveNext places the iterator on the
        ' first Info element, whose element children go to ReadApplicationInfo. A False result
        ' from it aborts the load before any section is read.
        Dim iter As XPathNodeIterator = nav.SelectDescendants("Info", "http://www.zallalor.com", True)

        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPath.XPathNodeType.Element)
        If iter.Count > 0 Then
            If Not ReadApplicationInfo(iter) Then Return False
        End If

        ' The element children of the first Sections element are the serialized sections.
        ' ReadDesignGroupSection is called only when there is at least one.
        iter = nav.SelectDescendants("Sections", "http://www.zallalor.com", True)

        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPath.XPathNodeType.Element)
        If iter.Count > 0 Then ReadDesignGroupSection(iter)

        Return True
    End Function

    ''' <summary>
    ''' Each child of Sections is read into a new section object. Only the section from the last
    ''' pass is set up and inserted into the document.
    ''' </summary>
    Friend Sub ReadDesignGroupSection(ByVal iterator As XPathNodeIterator)
        Dim data As String = String.Empty

        Dim sectiondata As DocData.Section = Nothing
        Dim elementIterator As XPath.XPathNodeIterator

        While iterator.MoveNext()
            Dim iteratorData As XPathNodeIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            ' The element name read through iteratorData picks the section class.
            data = iteratorData.Current.Name
            Select Case data
                ' The Section-prefixed names and the short names map to the same three classes.
                Case "SectionOneColumn", "OneColumn"
                    sectiondata = New DocData.OneColumnSection
                Case "SectionTwoColumn", "TwoColumn"
                    sectiondata = New DocData.TwoColumnSection
                Case "SectionAutoFlow", "AutoColumn"
                    sectiondata = New DocData.AutoColumnSection
                Case Else
                    ' An unrecognised name returns at once, so nothing is added to the document,
                    ' not even a section read in an earlier pass.
                    Return
            End Select

            'we need to create a new object for this object's data
            sectiondata.ReadElement(iteratorData)
            ' The Elements container is found among the section's descendants, and its element
            ' children are read into the new section through ReadElements.
            elementIterator = iteratorData.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            elementIterator.MoveNext()
            elementIterator = elementIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If elementIterator.Count > 0 Then ReadElements(elementIterator, sectiondata, True, False)
        End While

        ' Setup runs before insertion, so every element already has its key and layout when the
        ' document is rebuilt.
        SetupAfterDesignGroupOpen(sectiondata)

        ' add section to the main document
        LoadDesignGroupSection(sectiondata)
    End Sub


    ''' <summary>
    ''' Inserts the section after the active one and advances ActiveDataSectionIndex by one, so an
    ''' active index of 2 becomes 3 and the new section becomes active. With no active section, the
    ''' new section is appended and made active at index 0.
    ''' </summary>
    Private Sub LoadDesignGroupSection(ByVal newSection As DocData.Section)
        Dim oldDataSection As DocData.Section

        oldDataSection = AcquireActiveDataSection()
        If Not oldDataSection Is Nothing Then
            DocumentData.Sections.InsertAfter(oldDataSection.Index, newSection)
            DocumentData.ActiveDataSectionIndex += 1
        Else 'There was not an active data section, so we need to add the first section
            DocumentData.Sections.Add(newSection)
            'And since this is the first section, the new active data section is this one
            DocumentData.ActiveDataSectionIndex = 0
        End If

        'The active element object should always be the same as the current active section if the element has no name
        DocumentData.SelectedObject = newSection
        ' The selection and the property grid are pointed at the new section before the document
        ' is rebuilt.
        LoadElementPropertyGrid(newSection)

        ' The active section is fetched again so the label shows the new section. Index 3 with a
        ' column type of TwoColumn would read "Section 4 TwoColumn".
        oldDataSection = AcquireActiveDataSection()
        BarOptions.Text = "Section " + CStr(oldDataSection.Index + 1) + " " + oldDataSection.ColumnType
        CheckBoxItemSaveOptions.Enabled = True

        RefreshActiveElementAndBuild()

        ' After the rebuild, the page that holds the section is found and drawn.
        CurrentPageIndex = GetCurrentPageForSection()
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' For each data element, this copies the section's index, assigns a key from the element's
    ''' name through GetElementKey, and runs SetupAfterOpen with the page inside width.
    ''' </summary>
    Friend Sub SetupAfterDesignGroupOpen(ByVal newSection As DocData.Section)
        For Each e As DocData.Element In newSection.DataElements
            e.SectionIndex = newSection.Index
            e.Key = GetElementKey(e.Name)
            e.SetupAfterOpen(Me.DocumentPages.PageInsideWidth)
        Next
    End Sub

#End Region

#Region "Drawing"
    Private Sub DrawPage(pageIndex As Integer)
        Dim pbSize As System.Drawing.Size

        ' With no pages, nothing is drawn and the navigation state is left unchanged.
        If Me.DocumentPages.Pages Is Nothing Then
            Return
        End If

        If Me.DocumentPages.Pages.Count < 1 Then
            Return
        End If

        Dim zoomFactor As Single = CSng(Me.Zoom * 0.01)

        ' The bitmap and m_myGraphics are created only when the picture box has no image. Later
        ' calls reuse them at their first size, so a zoom or page size change needs
        ' DrawPageWithResize.
        If Me.PictureBoxDocument.Image Is Nothing Then
            ' Create a new Bitmap the same size as the picture box.

            pbSize.Width = CInt((Me.DocumentPages.PageWidth * zoomFactor))
            ' A page 850 units wide at a zoom of 50 gives a 425-pixel-wide bitmap.
            pbSize.Height = CInt((Me.DocumentPages.PageHeight * zoomFactor))
            Try
                Me.PictureBoxDocument.Image = New Bitmap(pbSize.Width, pbSize.Height)
            Catch ae As ArgumentException
                ' When the Bitmap constructor rejects the scaled size with an ArgumentException, a
                ' fixed 425 by 550 bitmap is used instead.
                pbSize.Width = 425
                pbSize.Height = 550
                Me.PictureBoxDocument.Image = New Bitmap(pbSize.Width, pbSize.Height)
            End Try

            Me.PictureBoxDocument.Size = pbSize

            ' Create the Graphics object used to draw.
            m_myGraphics = Graphics.FromImage(Me.PictureBoxDocument.Image)

        End If

        m_myGraphics.Clear(Color.White)
        ' The whole page is cleared to white and drawn at the origin with the zoom factor and
        ' m_answerKey.
        Me.DocumentPages.Pages(pageIndex).Draw(m_myGraphics, 0, 0, zoomFactor, m_answerKey, False)
        ' While a saved document is opening, the initial surround routine marks the active
        ' element; otherwise the normal one does.
        If OpeningSavedDocument Then
            DrawInitialActiveElementSurround(m_myGraphics, zoomFactor, pageIndex)
        Else
            DrawActiveElementSurround(m_myGraphics, zoomFactor, pageIndex)
        End If
        Me.PictureBoxDocument.Show()
        Me.PictureBoxDocument.Refresh()

        ' Of the two drawing methods, only this one updates the navigation state.
        UpdateNavigationState()
    End Sub

    ''' <summary>
    ''' Always replaces the bitmap and m_myGraphics at the current zoom. Unlike DrawPage it does not
    ''' check for an empty page list, so the caller must pass a valid page index.
    ''' </summary>
    Private Sub DrawPageWithResize(pageNumber As Integer)
        Dim pbSize As System.Drawing.Size
        Dim scaledW As Integer
        Dim scaledH As Integer
        Dim oldImage As System.Drawing.Image = Me.PictureBoxDocument.Image
        Dim oldGraphics As Graphics = m_myGraphics
        Dim zoomFactor As Single = CSng(Me.Zoom * 0.01)

        scaledW = CInt((Me.DocumentPages.PageWidth * zoomFactor))
        scaledH = CInt((Me.DocumentPages.PageHeight * zoomFactor))
        pbSize.Width = scaledW
        pbSize.Height = scaledH


        Try
            Me.PictureBoxDocument.Image = New Bitmap(pbSize.Width, pbSize.Height)
        Catch ae As ArgumentException
            pbSize.Width = 425
            pbSize.Height = 550
            Me.PictureBoxDocument.Image = New Bitmap(pbSize.Width, pbSize.Height)
        End Try

        Me.PictureBoxDocument.Size = pbSize

        ' Create the Graphics object used to draw.
        m_myGraphics = Graphics.FromImage(Me.PictureBoxDocument.Image)
        ' The old Graphics and image are disposed only after the new ones are in place, so the
        ' picture box never holds a disposed image.
        If oldGraphics IsNot Nothing Then oldGraphics.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()

        m_myGraphics.Clear(Color.White)
        Me.DocumentPages.Pages(pageNumber).Draw(m_myGraphics, 0, 0, zoomFactor, m_answerKey, False)
        If OpeningSavedDocument Then
            DrawInitialActiveElementSurround(m_myGraphics, zoomFactor, pageNumber)
        Else
            DrawActiveElementSurround(m_myGraphics, zoomFactor, pageNumber)
        End If
        Me.PictureBoxDocument.Show()
        Me.PictureBoxDocument.Refresh()

    End Sub
#End Region

#Region "Printer and Page Design Methods"

    Public Sub SetPrinterAndPageSettings()
        ' The workspace settings are deep-cloned, so the paper and margin changes below stay on
        ' MyPrintDocument.
        MyPrintDocument.PrinterSettings = DirectCast(Utilities.DeepClone(FormWorkspace.CurrentPrinterSettings), PrinterSettings)

        Dim haveFoundPaperInPrinterCollection As Boolean
        Dim paperSizeChange As Boolean

        If PrintUtilities.PrinterInstalled() = True Then
            'We load from the saved document
            If Not Me.DocumentPages.PrintSettings.PaperSizeKind.Trim = String.Empty Then

                Try
                    ' Paper sizes are matched by comparing the Kind's name with the stored kind
                    ' text. A match whose width or height differs from the stored values is marked
                    ' for replacement.
                    For Each paper As PaperSize In MyPrintDocument.PrinterSettings.PaperSizes
                        If paper.Kind.ToString = Me.DocumentPages.PrintSettings.PaperSizeKind.Trim Then
                            MyPrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = paper
                            haveFoundPaperInPrinterCollection = True

                            If paper.Width <> Me.DocumentPages.PrintSettings.PaperWidth _
                            Or paper.Height <> Me.DocumentPages.PrintSettings.PaperHeight Then
                                paperSizeChange = True
                            End If
                            Exit For
                        End If
                    Next
                Catch ipe As InvalidPrinterException

                Catch ape As AccessViolationException

                End Try
                ' An unmatched kind becomes a custom PaperSize with the stored name and
                ' dimensions.
                If haveFoundPaperInPrinterCollection = False Then
                    Dim myPaperSizeLetter As New PaperSize(Me.DocumentPages.PrintSettings.PaperSizeKind, Me.DocumentPages.PrintSettings.PaperWidth, Me.DocumentPages.PrintSettings.PaperHeight)
                    MyPrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = myPaperSizeLetter
                End If

                ' A matched size with different dimensions is replaced by the stored ones. For
                ' example, a stored A4 of 827 by 1169 against a printer A4 of 826 by 1169 ends up
                ' as 827 by 1169.
                If paperSizeChange = True Then
                    Dim newPaperSize As New PaperSize(Me.DocumentPages.PrintSettings.PaperSizeKind, Me.DocumentPages.PrintSettings.PaperWidth, Me.DocumentPages.PrintSettings.PaperHeight)
                    MyPrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = newPaperSize
                End If

                'Since the custom size intercepts the width of the paper size, this should override the value
                'obtained from the printer settings object. Does not work without Try Catch blocks.

                Try
                    MyPrintDocument.DefaultPageSettings.Landscape = Me.DocumentPages.PrintSettings.Landscape
                Catch ofe As OverflowException

                End Try

                ' Each margin has its own Try, so an overflow on one margin does not stop the
                ' others from being set.
                Try
                    MyPrintDocument.DefaultPageSettings.Margins.Left = Me.DocumentPages.PrintSettings.MarginsLeft
                Catch ofe As OverflowException

                End Try

                Try
                    MyPrintDocument.DefaultPageSettings.Margins.Top = Me.DocumentPages.PrintSettings.MarginsTop
                Catch ofe As OverflowException

                End Try

                Try
                    MyPrintDocument.DefaultPageSettings.Margins.Right = Me.DocumentPages.PrintSettings.MarginsRight
                Catch ofe As OverflowException

                End Try

                Try
                    MyPrintDocument.DefaultPageSettings.Margins.Bottom = Me.DocumentPages.PrintSettings.MarginsBottom
                Catch ofe As OverflowException

                End Try

                ' The printable area reported for the chosen paper is copied back into the
                ' document's print settings.
                Try
                    Me.DocumentPages.PrintSettings.PrintableAreaLeft = CInt(MyPrintDocument.DefaultPageSettings.PrintableArea.Left)
                    Me.DocumentPages.PrintSettings.PrintableAreaTop = CInt(MyPrintDocument.DefaultPageSettings.PrintableArea.Top)
                    Me.DocumentPages.PrintSettings.PrintableAreaWidth = CInt(MyPrintDocument.DefaultPageSettings.PrintableArea.Width)
                    Me.DocumentPages.PrintSettings.PrintableAreaHeight = CInt(MyPrintDocument.DefaultPageSettings.PrintableArea.Height)
                Catch ofe As OverflowException

                Catch ipe As InvalidPrinterException

                End Try
            Else
                ' With no paper kind stored, a size named "Letter" is built from the stored width
                ' and height.
                Dim myPaperSize As New PaperSize("Letter", Me.DocumentPages.PrintSettings.PaperWidth, Me.DocumentPages.PrintSettings.PaperHeight)

                MyPrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = myPaperSize
            End If
        Else
            ' With no printer installed, the same Letter-named custom size is used.
            Dim myPaperSize As New PaperSize("Letter", Me.DocumentPages.PrintSettings.PaperWidth, Me.DocumentPages.PrintSettings.PaperHeight)
            MyPrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = myPaperSize
        End If

        Dim pageWidth, pageHeight As Integer

        ' Page dimensions come from the chosen paper size, and fall back to the stored values when
        ' printer access throws.
        Try
            pageWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
        Catch ape As AccessViolationException
            pageWidth = Me.DocumentPages.PrintSettings.PaperWidth
        Catch ipe As InvalidPrinterException
            pageWidth = Me.DocumentPages.PrintSettings.PaperWidth
        End Try
        Try
            pageHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height
        Catch ape As AccessViolationException
            pageHeight = Me.DocumentPages.PrintSettings.PaperHeight
        Catch ipe As InvalidPrinterException
            pageHeight = Me.DocumentPages.PrintSettings.PaperHeight
        End Try

        ' A printable width of 0 means no printer value was recorded, so the area is derived from
        ' the margins. A paper width of 850 with left and right margins of 100 gives a width of
        ' 650.
        If Me.DocumentPages.PrintSettings.PrintableAreaWidth = 0 Then
            Me.DocumentPages.PrintSettings.PrintableAreaLeft = Me.DocumentPages.PrintSettings.MarginsLeft
            Me.DocumentPages.PrintSettings.PrintableAreaTop = Me.DocumentPages.PrintSettings.MarginsTop
            Me.DocumentPages.PrintSettings.PrintableAreaWidth = Me.DocumentPages.PrintSettings.PaperWidth - Me.DocumentPages.PrintSettings.MarginsLeft - Me.DocumentPages.PrintSettings.MarginsRight
            Me.DocumentPages.PrintSettings.PrintableAreaHeight = Me.DocumentPages.PrintSettings.PaperHeight - Me.DocumentPages.PrintSettings.MarginsTop - Me.DocumentPages.PrintSettings.MarginsBottom
        End If
        ' The orientation and paper dimensions are passed on to resize the document pages.
        Me.DocumentPages.SetPageDimensions(MyPrintDocument.DefaultPageSettings.Landscape, pageWidth, pageHeight)

    End Sub

    Public Function PageSetup() As DialogResult
        ' The dialog edits MyPrintDocument directly, so its changes are already in place when it
        ' returns.
        Using mySetup = New PageSetupDialog With {.Document = MyPrintDocument}
            'Workaround for a Microsoft issue with metric margins
            'KB883767: Metric values that you set for the margins in a Windows-based program are not maintained
            If RegionInfo.CurrentRegion.IsMetric = True Then
                mySetup.EnableMetric = True
            End If

            Try
                ' OK applies the changes and returns OK. An invalid printer returns Cancel after
                ' the warning, and closing the dialog any other way falls through to None.
                If mySetup.ShowDialog(FormWorkspace) = DialogResult.OK Then
                    UpdateAfterPagePrinterChange()
                    Return DialogResult.OK
                End If
            Catch ipe As InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is invalid or not installed. At least one valid printer must be installed to access the page setup. Check your printer collection in the system control panel and ensure that at least one printer is installed, is enabled, and is set as the default printer.")
                Return DialogResult.Cancel
            Finally

            End Try
        End Using

        Return DialogResult.None
    End Function

    Private Sub UpdateAfterPagePrinterChange()
        ' UpdatePageSettings runs before SetPrinterAndPageSettings, which reads the document's
        ' print settings.
        UpdatePageSettings()
        SetPrinterAndPageSettings()

        BuildDocument()
        ' If the rebuild leaves fewer pages, the view returns to the first page. Being on page 5
        ' of 5 and rebuilding to 3 pages shows page 1.
        If Me.CurrentPageIndex > Me.DocumentPages.Pages.Count - 1 Then
            Me.CurrentPageIndex = 0
        End If
        ' The resizing draw is used because the page's pixel size may have changed.
        DrawPageWithResize(Me.CurrentPageIndex)
    End Sub


#End Region

End Class
