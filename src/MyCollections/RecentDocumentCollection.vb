Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One entry of the recent documents list: the full path, the file name shown in the menu and
''' the folder shown as its tooltip.
''' </summary>
Public Class RecentDocument

    Private _filePath As String = String.Empty
    Private _fileName As String = String.Empty
    Private _fileFolder As String = String.Empty

#Region "Properties"

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Public Property FileFolder() As String
        Get
            Return _fileFolder
        End Get
        Set(ByVal value As String)
            _fileFolder = value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' The recently opened documents, newest first, saved with the application settings as one
''' RecentDocuments element holding a RecentDocument element per entry.
''' </summary>
Public Class RecentDocumentCollection
    Inherits Collection(Of RecentDocument)

    Private Const CollectionElement As String = "RecentDocuments"
    Private Const EntryElement As String = "RecentDocument"

#Region "Methods"

    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement(CollectionElement)
        For Each document As RecentDocument In Me
            writer.WriteStartElement(EntryElement)
            writer.WriteAttributeString("filePath", document.FilePath)
            writer.WriteAttributeString("fileName", document.FileName)
            writer.WriteAttributeString("fileFolder", document.FileFolder)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Replaces the list with the entries saved under the current node. Without a saved list
    ''' the list stays as it is.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        Dim lists As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        While lists.MoveNext()
            If lists.Current.LocalName = CollectionElement Then
                Clear()
                Dim entries As XPathNodeIterator = lists.Current.SelectChildren(XPathNodeType.Element)
                While entries.MoveNext()
                    Dim document As New RecentDocument
                    document.FilePath = entries.Current.GetAttribute("filePath", String.Empty)
                    document.FileName = entries.Current.GetAttribute("fileName", String.Empty)
                    document.FileFolder = entries.Current.GetAttribute("fileFolder", String.Empty)
                    Add(document)
                End While
                Exit While
            End If
        End While
    End Sub

#End Region
End Class
