Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' The number words in use (numbers written out in words) come from the number words file that the
''' settings name.
''' </summary>
Friend Module NumberWordsUtilities

    ''' <summary>
    ''' Reads the current number words file into AppSettings.NumberWordsActive. Each child of the
    ''' file's root element is one NumberWord. A missing or unreadable file leaves the words in use.
    ''' </summary>
    Friend Sub ProcessCurrentlyActiveNumberWordSet()
        Dim filePath As String = FileUtilities.AcquireNumberWordsFilePath()
        If filePath = String.Empty Then Return
        Dim doc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If doc Is Nothing OrElse doc.DocumentElement Is Nothing Then Return
        Dim iterator As XPathNodeIterator = doc.CreateNavigator().Select("/*")
        If Not iterator.MoveNext() Then Return
        Dim words As New NumberWords
        words.ReadProperties(iterator, iterator.Current.Name)
        FormWorkspace.AppSettings.NumberWordsActive = words
    End Sub

End Module
