Imports System.IO

''' <summary>
''' The spell-check dictionaries are the files in the Dictionaries folder beside the program; a
''' dictionary's name is its file name without the extension, e.g. "English (U.S.)".
''' </summary>
Public Module SpellingUtilities

    Private Function AcquireDictionariesFolder() As String
        Return Path.Combine(Application.StartupPath, "Dictionaries")
    End Function

    ''' <summary>
    ''' The dictionary names in alphabetical order; empty when the folder is missing.
    ''' </summary>
    Public Function GetAvailableSpellCheckDictionaries() As ArrayList
        Dim dictionaryList As New ArrayList
        Dim folder As String = AcquireDictionariesFolder()
        If Directory.Exists(folder) Then
            For Each dictionaryFile As String In Directory.GetFiles(folder)
                Dim dictionaryName As String = Path.GetFileNameWithoutExtension(dictionaryFile)
                If Not dictionaryList.Contains(dictionaryName) Then dictionaryList.Add(dictionaryName)
            Next
        End If
        dictionaryList.Sort(StringComparer.CurrentCultureIgnoreCase)
        Return dictionaryList
    End Function

    Public Function IsValidDictionary(ByVal dictionaryName As String) As Boolean
        Return GetAvailableSpellCheckDictionaries().Contains(dictionaryName)
    End Function

End Module
