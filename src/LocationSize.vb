' Keeps a WindowLocationSize for the main window and for several editor and helper windows, and
' saves and restores the listed ones as a group inside a single "LocationSize" element. Every
' field is created with New, so a property hands back a ready object unless a caller has assigned
' Nothing to it. WriteProperties opens the wrapper element, asks each child object to write itself
' under a tag and then closes the element. ReadProperties finds that wrapper below the caller's
' current node, gathers its element children and hands that one iterator to each child object
' along with the tag to look for, so the tags in both methods must match for a value to
' round-trip.
Imports System.Xml
Imports System.Xml.XPath

Public Class LocationSize

    'app location and size 
    Private _appWindowLocationSize As New WindowLocationSize
    Private _headerFooterLocationSize As New WindowLocationSize
    Private _pictureEditorLocationSize As New WindowLocationSize
    Private _epigraphsEditorLocationSize As New WindowLocationSize
    Private _globalFontEditorLocationSize As New WindowLocationSize
    Private _globalColorEditorLocationSize As New WindowLocationSize
    Private _customQuestionEditorLocationSize As New WindowLocationSize
    Private _wordProblemTemplateEditorLocationSize As New WindowLocationSize
    Private _wordProblemNameObjectEditorLocationSize As New WindowLocationSize
    Private _numberWordsEditorLocationSize As New WindowLocationSize
    Private _shoppingItemsEditorLocationSize As New WindowLocationSize
    Private _currencyCollectionEditorLocationSize As New WindowLocationSize
    Private _helpWindowLocationSize As New WindowLocationSize
    Private _spellCheckerLocation As New WindowLocationSize
    Private _imageSelectorLocationSize As New WindowLocationSize


    ''' <summary>
    ''' WriteProperties and ReadProperties call straight into the object each property holds, so any
    ''' property they use must hold an object, not Nothing, when they run. The setter replaces the
    ''' whole object rather than copying its values.
    ''' </summary>
    Public Property AppWindowLocationSize As WindowLocationSize
        Get
            Return _appWindowLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _appWindowLocationSize = value
        End Set
    End Property

    Public Property HeaderFooterLocationSize As WindowLocationSize
        Get
            Return _headerFooterLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _headerFooterLocationSize = value
        End Set
    End Property

    Public Property PictureEditorLocationSize As WindowLocationSize
        Get
            Return _pictureEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _pictureEditorLocationSize = value
        End Set
    End Property

    Public Property EpigraphsEditorLocationSize As WindowLocationSize
        Get
            Return _epigraphsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _epigraphsEditorLocationSize = value
        End Set
    End Property
    Public Property GlobalFontEditorLocationSize As WindowLocationSize
        Get
            Return _globalFontEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _globalFontEditorLocationSize = value
        End Set
    End Property
    Public Property GlobalColorEditorLocationSize As WindowLocationSize
        Get
            Return _globalColorEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _globalColorEditorLocationSize = value
        End Set
    End Property

    Public Property CustomQuestionEditorLocationSize As WindowLocationSize
        Get
            Return _customQuestionEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _customQuestionEditorLocationSize = value
        End Set
    End Property

    Public Property WordProblemTemplateEditorLocationSize As WindowLocationSize
        Get
            Return _wordProblemTemplateEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _wordProblemTemplateEditorLocationSize = value
        End Set
    End Property

    Public Property WordProblemNameObjectEditorLocationSize As WindowLocationSize
        Get
            Return _wordProblemNameObjectEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _wordProblemNameObjectEditorLocationSize = value
        End Set
    End Property

    Public Property NumberWordsEditorLocationSize As WindowLocationSize
        Get
            Return _numberWordsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _numberWordsEditorLocationSize = value
        End Set
    End Property

    Public Property ShoppingItemsEditorLocationSize As WindowLocationSize
        Get
            Return _shoppingItemsEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _shoppingItemsEditorLocationSize = value
        End Set
    End Property

    Public Property CurrencyCollectionEditorLocationSize As WindowLocationSize
        Get
            Return _currencyCollectionEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _currencyCollectionEditorLocationSize = value
        End Set
    End Property

    Public Property HelpWindowLocationSize As WindowLocationSize
        Get
            Return _helpWindowLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _helpWindowLocationSize = value
        End Set
    End Property

    Public Property SpellCheckerLocation As WindowLocationSize
        Get
            Return _spellCheckerLocation
        End Get
        Set(ByVal value As WindowLocationSize)
            _spellCheckerLocation = value
        End Set
    End Property

    Public Property ImageSelectorLocationSize As WindowLocationSize
        Get
            Return _imageSelectorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _imageSelectorLocationSize = value
        End Set
    End Property


    ''' <summary>
    ''' Every child write happens between WriteStartElement and WriteEndElement, so the children
    ''' nest inside one LocationSize element. Each call's returned writer replaces myWriter, and the
    ''' next step uses it. A Nothing writer produces no output and is returned as Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlTextWriter) As XmlTextWriter
        If myWriter IsNot Nothing Then
            myWriter.WriteStartElement("LocationSize")

            ' The order of these calls fixes the order of the child elements inside LocationSize.
            myWriter = AppWindowLocationSize.WriteProperties(myWriter, "AppWindowLocationSize")
            myWriter = SpellCheckerLocation.WriteProperties(myWriter, "SpellCheckerLocation")
            myWriter = EpigraphsEditorLocationSize.WriteProperties(myWriter, "EpigraphsEditorLocationSize")
            myWriter = GlobalFontEditorLocationSize.WriteProperties(myWriter, "GlobalFontEditorLocationSize")
            myWriter = GlobalColorEditorLocationSize.WriteProperties(myWriter, "GlobalColorEditorLocationSize")
            myWriter = PictureEditorLocationSize.WriteProperties(myWriter, "PictureEditorLocationSize")
            myWriter = WordProblemNameObjectEditorLocationSize.WriteProperties(myWriter, "WordProblemNameObjectEditorLocationSize")
            myWriter = CustomQuestionEditorLocationSize.WriteProperties(myWriter, "CustomQuestionEditorLocationSize")
            ' This entry is written under "CustomWordProblemTemplateEditorLocationSize" rather
            ' than the property's own name; ReadProperties uses the same tag, and the two must
            ' change together.
            myWriter = WordProblemTemplateEditorLocationSize.WriteProperties(myWriter, "CustomWordProblemTemplateEditorLocationSize")
            myWriter = CurrencyCollectionEditorLocationSize.WriteProperties(myWriter, "CurrencyCollectionEditorLocationSize")
            myWriter = ShoppingItemsEditorLocationSize.WriteProperties(myWriter, "ShoppingItemsEditorLocationSize")
            myWriter = HeaderFooterLocationSize.WriteProperties(myWriter, "HeaderFooterLocationSize")
            myWriter = NumberWordsEditorLocationSize.WriteProperties(myWriter, "NumberWordsEditorLocationSize")
            myWriter = ImageSelectorLocationSize.WriteProperties(myWriter, "ImageSelectorLocationSize")


            ' Closing here, after the last child, keeps every child inside the wrapper; closing
            ' any earlier would leave the later children outside it.
            myWriter.WriteEndElement()
        End If

        Return myWriter
    End Function
    ''' <summary>
    ''' myIterator must already sit on a node, since its Current is used directly and the search for
    ''' LocationSize starts beneath that node. A Nothing iterator leaves every stored object as it
    ''' was.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            ' With matchSelf False the search covers every level below the current node, not only
            ' its direct children, and never matches the current node itself even if it is named
            ' LocationSize. Both the local name and the namespace must match, so an element
            ' written in a different namespace would not be found.
            Dim myIterator1 As XPathNodeIterator = myIterator.Current.SelectDescendants("LocationSize", "http://www.zallalor.com", False)
            ' MoveNext places the iterator on the first LocationSize found in document order; any
            ' later matches are not used.
            myIterator1.MoveNext()
            ' The iterator is replaced by one over that element's element children only, so text,
            ' comment and whitespace nodes are skipped; this single iterator is what each reader
            ' below receives.
            myIterator1 = myIterator1.Current.SelectChildren(XPathNodeType.Element)

            ' Each object is given the shared child iterator and the tag it was written under; the
            ' tags here mirror those in WriteProperties, though the listing order differs
            ' slightly.
            AppWindowLocationSize.ReadProperties(myIterator1, "AppWindowLocationSize")
            SpellCheckerLocation.ReadProperties(myIterator1, "SpellCheckerLocation")
            EpigraphsEditorLocationSize.ReadProperties(myIterator1, "EpigraphsEditorLocationSize")
            GlobalFontEditorLocationSize.ReadProperties(myIterator1, "GlobalFontEditorLocationSize")
            GlobalColorEditorLocationSize.ReadProperties(myIterator1, "GlobalColorEditorLocationSize")
            PictureEditorLocationSize.ReadProperties(myIterator1, "PictureEditorLocationSize")
            WordProblemNameObjectEditorLocationSize.ReadProperties(myIterator1, "WordProblemNameObjectEditorLocationSize")
            CustomQuestionEditorLocationSize.ReadProperties(myIterator1, "CustomQuestionEditorLocationSize")
            ShoppingItemsEditorLocationSize.ReadProperties(myIterator1, "ShoppingItemsEditorLocationSize")
            WordProblemTemplateEditorLocationSize.ReadProperties(myIterator1, "CustomWordProblemTemplateEditorLocationSize")
            CurrencyCollectionEditorLocationSize.ReadProperties(myIterator1, "CurrencyCollectionEditorLocationSize")
            HeaderFooterLocationSize.ReadProperties(myIterator1, "HeaderFooterLocationSize")
            NumberWordsEditorLocationSize.ReadProperties(myIterator1, "NumberWordsEditorLocationSize")
            ImageSelectorLocationSize.ReadProperties(myIterator1, "ImageSelectorLocationSize")
        End If
    End Sub
End Class
