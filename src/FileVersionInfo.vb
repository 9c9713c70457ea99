''' <summary>
''' The application name and version a document file was saved with (its Info element), read by
''' FileUtilities.GetFileVersionInfo to tell whether the file can be opened. Version holds the
''' whole version text of files that wrote it as one string.
''' </summary>
Public Class FileVersionInfo

    Public Property ApplicationName As String = String.Empty
    Public Property Version As String = String.Empty
    Public Property MajorVersion As Integer
    Public Property MinorVersion As Integer
    Public Property BuildVersion As Integer
    Public Property RevisionVersion As Integer

End Class
