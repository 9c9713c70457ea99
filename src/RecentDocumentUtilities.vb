Imports System.IO

''' <summary>
''' Contains methods for maintaining a list of recently-opened documents.
''' </summary>
Module RecentDocumentUtilities
    ''' <summary>
    ''' Adds a document to the MRU list
    ''' </summary>
    ''' <param name="filePath">The path to the document.</param>
    Public Sub AddToRecentDocuments(ByVal filePath As String)
        'first remove if it is on the list
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            ' Stopping at the first match is enough because this method never leaves two
            ' entries for one path. A reopened file therefore moves to the top instead of
            ' being listed twice.
            If FormWorkspace.AppSettings.RecentDocuments(i).FilePath = filePath Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
                Exit For
            End If
        Next

        Dim NewDoc As New RecentDocument
        NewDoc.FilePath = filePath
        NewDoc.FileName = Path.GetFileName(filePath)
        Dim DocumentsFolder As String = AcquireDocumentsFolder()
        ' For paths under the documents folder, that folder's part of the path is shown as "My
        ' Documents".
        If DocumentsFolder.Length > 0 AndAlso filePath.StartsWith(DocumentsFolder, StringComparison.Ordinal) Then
            NewDoc.FileFolder = "My Documents" & filePath.Substring(DocumentsFolder.Length)
        Else
            NewDoc.FileFolder = Path.GetDirectoryName(filePath)
        End If

        ' Inserting at index 0 keeps the list ordered newest first.
        FormWorkspace.AppSettings.RecentDocuments.Insert(0, NewDoc)

        'Now remove the last item if necessary
        Do Until FormWorkspace.AppSettings.RecentDocuments.Count <= 10
            ' Index 10 is the eleventh entry. Repeating the removal trims a list that is
            ' already longer than ten down to the newest ten.
            FormWorkspace.AppSettings.RecentDocuments.RemoveAt(10)
        Loop
    End Sub

    ''' <summary>
    ''' Retrieves the "My Documents" folder
    ''' </summary>
    Private Function AcquireDocumentsFolder() As String
        'Retrieve the My Documents folder
        Dim DocumentsFolder As String
        Try
            DocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch ex As ArgumentException
            DocumentsFolder = String.Empty
        End Try
        Return DocumentsFolder
    End Function

    ''' <summary>
    ''' Removes a document from the MRU list
    ''' </summary>
    Public Sub RemoveFromRecentDocuments(ByVal filePath As String)
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If FormWorkspace.AppSettings.RecentDocuments(i).FilePath = filePath Then
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks that each file on the recent documents list actually exists; removes those that do not.
    ''' </summary>
    Public Sub CheckRecentDocuments()
        ' Walking from the end means RemoveAt never shifts an entry that has not been checked
        ' yet.
        For i As Integer = FormWorkspace.AppSettings.RecentDocuments.Count - 1 To 0 Step -1
            If Not File.Exists(FormWorkspace.AppSettings.RecentDocuments(i).FilePath) Then
                'if it doesn't exist, remove it
                FormWorkspace.AppSettings.RecentDocuments.RemoveAt(i)
            End If
        Next
    End Sub

End Module
