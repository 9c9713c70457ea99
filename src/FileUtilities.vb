' Resolves and creates the per-user folders and default data files the program works with. It also
' opens file streams that report failures as warning dialogs, reads the version block from saved
' XML documents, and copies files from the program's startup folder into the user folders. Several
' folder getters read a path cached in FormWorkspace.AppSettings and, when it is empty, build a
' default under the personal documents folder. They then pass that path to DirectoryExists, which
' creates it on demand, and some of them write the result back to the settings. The file-path
' getters and the Refresh methods call the folder getters, so calling them also creates the
' folders they need. Most failures come back as an empty string or Nothing rather than as
' exceptions.
Imports System.IO
Imports System.Windows.Forms
Imports System.Text
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DesignElements
Imports ZallaLor.MathResourceStudio6.MyCollections

Module FileUtilities

#Region "   Create Folders Methods"

    ''' <summary>
    ''' Builds the top-level folder under the user's personal documents folder and creates it if it
    ''' is missing; AcquireMathResourceStudioDocumentsFolder extends this path. A GetFolderPath call
    ''' that throws ArgumentException is tried once more, and a second failure leaves UserPath
    ''' empty. When creation fails, the reason from DirectoryExists is shown and an empty string is
    ''' returned, which callers treat as having no folder.
    ''' </summary>
    Public Function AcquireValriTecDocumentsFolder() As String
        Dim MyPath As String = String.Empty
        Dim UserPath As String = String.Empty

        Try
            UserPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch ex1 As ArgumentException
            Try
                UserPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Catch ex2 As ArgumentException

            End Try
        End Try

        MyPath = UserPath & "\Brightfield Works"

        Dim message As String = DirectoryExists(MyPath)
        If message = String.Empty Then
            Return MyPath
        End If

        ShowWarningMessage("Failed to create the Brightfield Works document folder in personal documents folder. Reason: " & message)
        Return String.Empty
    End Function

    ''' <summary>
    ''' Appends the product subfolder to the root from AcquireValriTecDocumentsFolder and creates
    ''' it. The Documents, Templates, Data, Epigraphs, Currency Collections and Small Image
    ''' Collections defaults are built from this path. It returns an empty string without a warning
    ''' of its own, both when the root is unavailable (the root call has already warned) and when
    ''' the subfolder cannot be created.
    ''' </summary>
    Public Function AcquireMathResourceStudioDocumentsFolder() As String

        Dim MyPath As String = AcquireValriTecDocumentsFolder()
        If MyPath = String.Empty Then
            Return String.Empty
        End If
        MyPath += "\Math Resource Studio"

        Dim message As String = DirectoryExists(MyPath)
        If message <> String.Empty Then
            Return String.Empty
        End If

        Return MyPath
    End Function


    ''' <summary>
    ''' A non-empty Documents setting is used as it stands; only an empty setting builds the default
    ''' product-folder\Documents path. In both cases the folder is created if missing, and the
    ''' resolved path is written back to the settings, so later calls skip the derivation.
    ''' </summary>
    Public Function AcquireDocumentsDirectory() As String
        Dim documentsDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.Documents
        If (documentsDirectory = String.Empty) Then
            documentsDirectory = AcquireMathResourceStudioDocumentsFolder()
            If documentsDirectory = String.Empty Then
                Return String.Empty
            End If
            documentsDirectory &= "\Documents"
        End If
        Dim message = DirectoryExists(documentsDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Documents folder in the Math Resource Studio folder. Reason: " & message)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Documents = documentsDirectory
        Return documentsDirectory
    End Function

    ''' <summary>
    ''' Returns the per-user application-data folder for this product; one CreateDirectory call
    ''' creates both nested subfolders. It neither reads nor updates AppSettings, so the path is
    ''' recomputed on every call, and a GetFolderPath failure returns an empty string without a
    ''' warning.
    ''' </summary>
    Public Function AcquireApplicationDataPath() As String

        Dim MyPath As String = String.Empty
        Dim UserPath As String = String.Empty
        Dim message As String

        Try
            UserPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Catch ex1 As ArgumentException
            Return String.Empty
        Catch ex1 As DllNotFoundException
            Return String.Empty
        End Try

        MyPath = UserPath & "\Brightfield Works\Math Resource Studio 6"

        message = DirectoryExists(MyPath)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Math Resource Studio 6 product folder in application data folder. Reason: " & message)
            Return String.Empty
        End If
        Return MyPath
    End Function


    ''' <summary>
    ''' Ensures the folder exists rather than only testing for it: a missing folder is created,
    ''' along with any missing parents. The result is an empty string on success or the exception
    ''' message on failure, and callers compare it with String.Empty. A Nothing or empty path fails
    ''' in CreateDirectory and comes back as a message. The derived exception types are caught
    ''' before their bases ArgumentException and IOException, because a base-type Catch placed
    ''' earlier would take them first.
    ''' </summary>
    Public Function DirectoryExists(ByVal directoryPath As String) As String

        Dim message As String = String.Empty

        If Not Directory.Exists(directoryPath) Then
            Try
                Directory.CreateDirectory(directoryPath)
            Catch UnAuthorizedEx As UnauthorizedAccessException
                message = UnAuthorizedEx.Message
            Catch NotSupportedException As NotSupportedException
                message = NotSupportedException.Message
            Catch ArgumentNullException As ArgumentNullException
                message = ArgumentNullException.Message
            Catch ArgumentException As ArgumentException
                message = ArgumentException.Message
            Catch PathTooLongEx As PathTooLongException
                message = PathTooLongEx.Message
            Catch DirectoryNotFoundException As DirectoryNotFoundException
                message = DirectoryNotFoundException.Message
            Catch IOException As System.IO.IOException
                message = IOException.Message
            End Try
        End If

        Return message

    End Function

    ''' <summary>
    ''' Returns the Templates folder under the program's startup folder and creates it if it is
    ''' missing. It ignores the user's Templates setting, which AcquireTemplatesFolder uses. A
    ''' failure returns an empty string without a warning.
    ''' </summary>
    Public Function AcquireDefaultTemplatesFolder() As String
        Dim programPath As String = Application.StartupPath & "\Templates"

        Dim message As String = DirectoryExists(programPath)
        If message <> String.Empty Then
            Return String.Empty
        End If

        Return programPath
    End Function

    ''' <summary>
    ''' Resolves the user's Templates folder the same way AcquireDocumentsDirectory resolves
    ''' Documents: the setting first, else product-folder\Templates, then create it, then store it
    ''' back in the settings.
    ''' </summary>
    Public Function AcquireTemplatesFolder() As String
        Dim templatesDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.Templates
        If (templatesDirectory = String.Empty) Then
            templatesDirectory = AcquireMathResourceStudioDocumentsFolder()
            If templatesDirectory = String.Empty Then
                Return String.Empty
            End If
            templatesDirectory &= "\Templates"
        End If
        Dim message = DirectoryExists(templatesDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Templates folder in Math Resource Studio folder. Reason: " & message)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Templates = templatesDirectory
        Return templatesDirectory

    End Function

    ''' <summary>
    ''' Uses the Currency setting or the product-folder\Currency Collections default and creates it.
    ''' The path is returned but not written back to the settings, so an empty setting is derived
    ''' again on each call.
    ''' </summary>
    Public Function AcquireCurrencyCollectionsFolder() As String

        Dim serviceDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.Currency
        If serviceDirectory = String.Empty Then
            serviceDirectory = AcquireMathResourceStudioDocumentsFolder()
            If serviceDirectory = String.Empty Then
                Return String.Empty
            End If
            serviceDirectory &= "\Currency Collections"

        End If

        Dim message = DirectoryExists(serviceDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Currency Collections folder in Math Resource Studio folder. Reason: " & message)
            Return String.Empty
        End If

        Return serviceDirectory

    End Function

    ''' <summary>
    ''' Same scheme as AcquireCurrencyCollectionsFolder, using the SmallImages setting or the Small
    ''' Image Collections subfolder; the result is not stored in the settings either.
    ''' </summary>
    Public Function AcquireSmallImageCollectionsFolder() As String

        Dim serviceDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.SmallImages
        If serviceDirectory = String.Empty Then
            serviceDirectory = AcquireMathResourceStudioDocumentsFolder()
            If serviceDirectory = String.Empty Then
                Return String.Empty
            End If
            serviceDirectory &= "\Small Image Collections"
        End If

        Dim message = DirectoryExists(serviceDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Small Image Collections folder in Math Resource Studio folder. Reason: " & message)
            Return String.Empty
        End If

        Return serviceDirectory

    End Function

    ''' <summary>
    ''' The Number Words default sits under the Data folder rather than the product folder.
    ''' AcquireDataDirectory therefore runs first and may itself create the Data path and store it.
    ''' The result is not written to the NumberWords setting.
    ''' </summary>
    Public Function AcquireNumberWordsFolder() As String

        Dim serviceDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.NumberWords
        If serviceDirectory = String.Empty Then
            serviceDirectory = AcquireDataDirectory()
            If serviceDirectory = String.Empty Then
                Return String.Empty
            End If
            serviceDirectory &= "\Number Words"

        End If

        Dim message = DirectoryExists(serviceDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Number Words folder in Math Resource Studio data folder. Reason: " & message)
            Return String.Empty
        End If

        Return serviceDirectory

    End Function

    ''' <summary>
    ''' Creates the Data, Epigraphs and Documents folders and fills their settings. The return
    ''' values are discarded; the calls are made only for these side effects.
    ''' </summary>
    Public Sub SetupMyDocumentsFolders()
        AcquireDataDirectory()
        AcquireEpigraphsFolder()
        AcquireDocumentsDirectory()
    End Sub

    ''' <summary>
    ''' Same pattern as AcquireDocumentsDirectory for the Data folder. AcquireNumberWordsFolder
    ''' builds on the path stored here.
    ''' </summary>
    Public Function AcquireDataDirectory() As String
        Dim documentsDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.Data
        If documentsDirectory = String.Empty Then
            documentsDirectory = AcquireMathResourceStudioDocumentsFolder()
            If documentsDirectory = String.Empty Then
                Return String.Empty
            End If
            documentsDirectory &= "\Data"
        End If
        Dim message = DirectoryExists(documentsDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Data folder in Math Resource Studio folder. Reason: " & message)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Data = documentsDirectory

        Return documentsDirectory

    End Function

    ''' <summary>
    ''' Same pattern for the Epigraphs folder. AcquireEpigraphsFilePath,
    ''' AcquireImportFolderEpigraphs and RefreshEpigraphsFolder all depend on it.
    ''' </summary>
    Public Function AcquireEpigraphsFolder() As String
        Dim epigraphsDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs
        If epigraphsDirectory = String.Empty Then
            epigraphsDirectory = AcquireMathResourceStudioDocumentsFolder()
            If epigraphsDirectory = String.Empty Then
                Return String.Empty
            End If
            epigraphsDirectory &= "\Epigraphs"
        End If
        Dim message = DirectoryExists(epigraphsDirectory)
        If message <> String.Empty Then
            ShowWarningMessage("Failed to create the Epigraphs folder in Math Resource Studio folder. Reason: " & message)
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs = epigraphsDirectory
        Return epigraphsDirectory
    End Function

    ''' <summary>
    ''' Returns the current epigraph file, or an empty string if there is none. With no saved path
    ''' it tries riddles.vqr and then quotations.vqr in the Epigraphs folder. A saved path is kept
    ''' only while its file still exists, and the chosen path is saved so the next call returns it
    ''' directly.
    ''' </summary>
    Public Function AcquireEpigraphsFilePath() As String
        Dim filePath As String = FormWorkspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath
        If (filePath = String.Empty) Then
            filePath = AcquireEpigraphsFolder() & "\riddles.vqr"
            If (Not File.Exists(filePath)) Then
                filePath = AcquireEpigraphsFolder() & "\quotations.vqr"
            End If
            If (Not File.Exists(filePath)) Then
                Return String.Empty
            End If
        End If
        If (Not File.Exists(filePath)) Then
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = filePath
        Return filePath
    End Function

    ''' <summary>
    ''' Same scheme as AcquireEpigraphsFilePath with a single default, currency collection USD.xml
    ''' in the Currency Collections folder. The second File.Exists check also rejects a saved path
    ''' whose file has since been deleted.
    ''' </summary>
    Public Function AcquireCurrencyCollectionFilePath() As String
        Dim filePath As String = FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath
        If (filePath = String.Empty) Then
            filePath = AcquireCurrencyCollectionsFolder() & "\currency collection USD.xml"
            If (Not File.Exists(filePath)) Then
                Return String.Empty
            End If
        End If
        If (Not File.Exists(filePath)) Then
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = filePath
        Return filePath
    End Function

    ''' <summary>
    ''' Same scheme, with small image collection.xml in the Small Image Collections folder as the
    ''' only default.
    ''' </summary>
    Public Function AcquireSmallImageCollectionFilePath() As String
        Dim filePath As String = FormWorkspace.AppSettings.MyFilePaths.SmallImageCollectionFilePath
        If (filePath = String.Empty) Then
            filePath = AcquireSmallImageCollectionsFolder() & "\small image collection.xml"
            If (Not File.Exists(filePath)) Then
                Return String.Empty
            End If
        End If
        If (Not File.Exists(filePath)) Then
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyFilePaths.SmallImageCollectionFilePath = filePath
        Return filePath
    End Function

    ''' <summary>
    ''' The saved path is trimmed before the emptiness test, so a setting made only of spaces also
    ''' falls back to english number words.xml in the Number Words folder.
    ''' </summary>
    Public Function AcquireNumberWordsFilePath() As String
        Dim filePath As String = FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath
        If (filePath.Trim() = String.Empty) Then
            filePath = AcquireNumberWordsFolder() & "\english number words.xml"
            If (Not File.Exists(filePath)) Then
                Return String.Empty
            End If
        End If
        If (Not File.Exists(filePath)) Then
            Return String.Empty
        End If
        FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath = filePath
        Return filePath
    End Function

    ''' <summary>
    ''' Returns the folder last used for importing epigraphs, defaulting to the Epigraphs folder.
    ''' The stored value is not checked for existence. If the default cannot be resolved, an empty
    ''' string is stored, so the next call tries again.
    ''' </summary>
    Public Function AcquireImportFolderEpigraphs() As String
        Dim epigraphsDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.ImportEpigraphs
        If epigraphsDirectory = String.Empty Then
            epigraphsDirectory = AcquireEpigraphsFolder()
            FormWorkspace.AppSettings.MyDefaultFolders.ImportEpigraphs = epigraphsDirectory
        End If
        Return epigraphsDirectory
    End Function
#End Region

#Region "   File Browsers"
    ''' <summary>
    ''' Creates or truncates the file (FileMode.Create) for writing and returns the open stream, or
    ''' Nothing if it cannot be opened; the caller owns the stream and must dispose it.
    ''' FileShare.Write lets other handles open the file for writing while this stream is open, but
    ''' refuses readers. ArgumentNullException and ArgumentOutOfRangeException are caught before
    ''' ArgumentException, and the path exceptions before IOException, because a Catch for a base
    ''' type placed first would take them.
    ''' </summary>
    Public Function OpenFileStreamWrite(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As FileStream
        Dim myFileStream As FileStream = Nothing
        Try
            myFileStream = New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.Write)
        Catch ArgumentNullException As ArgumentNullException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & ArgumentNullException.Message)
        Catch ArgumentOutOfRangeException As ArgumentOutOfRangeException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & ArgumentOutOfRangeException.Message)
        Catch ArgumentException As ArgumentException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & ArgumentException.Message)
        Catch UnAuthorizedAccessException As UnauthorizedAccessException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & UnAuthorizedAccessException.Message)
        Catch NotSupportedException As NotSupportedException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & NotSupportedException.Message)
        Catch DirectoryNotFoundException As DirectoryNotFoundException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & DirectoryNotFoundException.Message)
        Catch PathTooLongException As PathTooLongException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & PathTooLongException.Message)
        Catch FileNotFoundException As FileNotFoundException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & FileNotFoundException.Message)
        Catch IOException As IOException
            If allowErrorMessage Then ShowWarningMessage("File cannot be saved. Reason: " & IOException.Message)
        End Try

        Return myFileStream
    End Function

    ''' <summary>
    ''' Works like the two-argument overload, but shows the caller's message followed by the
    ''' exception text. For example, Could not export. becomes Could not export. Reason: followed by
    ''' the exception's message.
    ''' </summary>
    Public Function OpenFileStreamWrite(ByVal filePath As String, ByVal allowErrorMessage As Boolean, ByVal message As String) As FileStream
        Dim myFileStream As FileStream = Nothing
        Try
            Dim errorMessage As String = String.Empty
            Try
                myFileStream = New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.Write)
            Catch ArgumentNullException As ArgumentNullException
                errorMessage = ArgumentNullException.Message
            Catch ArgumentOutOfRangeException As ArgumentOutOfRangeException
                errorMessage = ArgumentOutOfRangeException.Message
            Catch ArgumentException As ArgumentException
                errorMessage = ArgumentException.Message
            Catch UnAuthorizedAccessException As UnauthorizedAccessException
                errorMessage = UnAuthorizedAccessException.Message
            Catch NotSupportedException As NotSupportedException
                errorMessage = NotSupportedException.Message
            Catch DirectoryNotFoundException As DirectoryNotFoundException
                errorMessage = DirectoryNotFoundException.Message
            Catch PathTooLongException As PathTooLongException
                errorMessage = PathTooLongException.Message
            Catch FileNotFoundException As FileNotFoundException
                errorMessage = FileNotFoundException.Message
            Catch IOException As IOException
                errorMessage = IOException.Message
            End Try
            If errorMessage <> String.Empty Then
                If allowErrorMessage Then ShowWarningMessage(message & " Reason: " & errorMessage)
            End If
        Finally
        End Try
        Return myFileStream
    End Function

    ''' <summary>
    ''' Opens an existing file for reading with FileShare.None, so no other handle can open the file
    ''' until the returned stream is disposed. It returns Nothing, optionally after a warning, when
    ''' the file is missing or cannot be opened. GetFileVersionInfo calls it with warnings off, so
    ''' an unreadable file quietly counts as having no version.
    ''' </summary>
    Public Function OpenFileStreamReadOnly(ByVal filePath As String,
                                           ByVal allowErrorMessage As Boolean) As FileStream
        Dim myFileStream As FileStream = Nothing
        Try
            myFileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ArgumentNullException As ArgumentNullException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & ArgumentNullException.Message)
        Catch ArgumentOutOfRangeException As ArgumentOutOfRangeException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & ArgumentOutOfRangeException.Message)
        Catch ArgumentException As ArgumentException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & ArgumentException.Message)
        Catch UnAuthorizedAccessException As UnauthorizedAccessException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & UnAuthorizedAccessException.Message)
        Catch NotSupportedException As NotSupportedException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & NotSupportedException.Message)
        Catch DirectoryNotFoundException As DirectoryNotFoundException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & DirectoryNotFoundException.Message)
        Catch PathTooLongException As PathTooLongException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & PathTooLongException.Message)
        Catch FileNotFoundException As FileNotFoundException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & FileNotFoundException.Message)
        Catch IOException As IOException
            If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & IOException.Message)
        End Try
        Return myFileStream
    End Function

    ''' <summary>
    ''' Opens a text reader that uses the system's default code page, unless the file starts with a
    ''' byte order mark, in which case the marked encoding wins. It returns Nothing on a caught
    ''' failure, and the caller must dispose the reader it gets.
    ''' </summary>
    Public Function OpenStreamReader(ByVal filePath As String, ByVal allowErrorMessage As Boolean) As StreamReader
        Dim myStreamReader As StreamReader = Nothing
        Try
            Dim errorMessage As String = String.Empty
            Try
                myStreamReader = New StreamReader(filePath, System.Text.Encoding.Default, True)
            Catch ArgumentNullException As ArgumentNullException
                errorMessage = ArgumentNullException.Message
            Catch ArgumentException As ArgumentException
                errorMessage = ArgumentException.Message
            Catch NotSupportedException As NotSupportedException
                errorMessage = NotSupportedException.Message
            Catch DirectoryNotFoundException As DirectoryNotFoundException
                errorMessage = DirectoryNotFoundException.Message

            Catch FileNotFoundException As FileNotFoundException
                errorMessage = FileNotFoundException.Message
            Catch IOException As IOException
                errorMessage = IOException.Message
            End Try
            If errorMessage <> String.Empty Then
                If allowErrorMessage Then ShowWarningMessage("File cannot be opened. Reason: " & errorMessage)
            End If
        Finally
        End Try
        Return myStreamReader
    End Function

#End Region

#Region "   File Compatibility"

    ''' <summary>
    ''' Returns the major version of the program that wrote the document. It returns 0 when the file
    ''' cannot be read, is not XML, has no Info block, or names an application outside the two
    ''' accepted names. A file with no application name but with a Version string counts as version
    ''' 1. For an accepted application, the first character of Version is converted, so 6.0.2 gives
    ''' 6; the numeric VersionMajor element is used only when Version is empty.
    ''' </summary>
    Public Function IsCompatibleDocumentFile(ByVal filePath As String) As Integer
        Dim fileVersioInfo As FileVersionInfo = Nothing
        Try
            fileVersioInfo = GetFileVersionInfo(filePath)

            If fileVersioInfo Is Nothing Then
                Return 0
            End If

            If fileVersioInfo.ApplicationName = String.Empty And fileVersioInfo.Version <> String.Empty Then
                Return 1

            ElseIf fileVersioInfo.ApplicationName.Contains("Math Resource Studio") OrElse fileVersioInfo.ApplicationName.Contains("Mathematics Resource Studio") Then
                If fileVersioInfo.Version <> String.Empty Then
                    Return CInt(fileVersioInfo.Version.Substring(0, 1))
                Else
                    Return fileVersioInfo.MajorVersion
                End If

            Else
                Return 0
            End If
        Finally
            If fileVersioInfo IsNot Nothing Then
                fileVersioInfo = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads the version block of a saved document. It loads the whole file as XML, takes the first
    ''' Info element in the expected namespace found from the document root, and copies that
    ''' element's children into a new FileVersionInfo by case-insensitive name. Unknown children are
    ''' ignored, and missing ones keep the object's defaults. It returns Nothing when the file
    ''' cannot be opened, is not well-formed XML, has no Info element, or a numeric element fails
    ''' CInt.
    ''' </summary>
    Public Function GetFileVersionInfo(ByVal filePath As String) As FileVersionInfo
        Dim fileVersionInformation As FileVersionInfo = New FileVersionInfo
        Dim myFileStream As FileStream = Nothing
        Dim xmlDocument As XmlDocument = Nothing
        Dim navigator As XPathNavigator = Nothing
        Try
            myFileStream = OpenFileStreamReadOnly(filePath, False)
            If myFileStream Is Nothing Then
                Return Nothing
            End If

            xmlDocument = New XmlDocument
            Dim infoIterator As XPathNodeIterator
            Dim childIterator As XPathNodeIterator
            Try
                xmlDocument.Load(myFileStream)
            Catch XmlException As XmlException
                Return Nothing
            Catch IOException As IOException
                Return Nothing
            End Try

            navigator = xmlDocument.CreateNavigator()
            If navigator Is Nothing Then
                Return Nothing
            End If

            ' The third argument (matchSelf) also tests the starting node. Both the local name and
            ' the namespace must match, so an Info element in another namespace is not found.
            infoIterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
            If infoIterator.Count = 0 Then
                Return Nothing
            End If

            ' Only the first Info element is read. MoveNext must be called before Current is
            ' valid.
            infoIterator.MoveNext()
            childIterator = infoIterator.Current.SelectChildren(XPathNodeType.Element)
            While childIterator.MoveNext()
                ' Names are lowered before matching, so VersionMajor and versionmajor both fill
                ' MajorVersion. When a name appears twice, the later value overwrites the earlier
                ' one.
                Select Case childIterator.Current.Name.ToLower()
                    Case "application"
                        fileVersionInformation.ApplicationName = childIterator.Current.Value
                    Case "versionmajor"
                        ' CInt throws InvalidCastException for non-numeric text such as six, and
                        ' the outer Catch turns that into Nothing.
                        fileVersionInformation.MajorVersion = CInt(childIterator.Current.Value)
                    Case "versionminor"
                        fileVersionInformation.MinorVersion = CInt(childIterator.Current.Value)
                    Case "versionbuild"
                        fileVersionInformation.BuildVersion = CInt(childIterator.Current.Value)
                    Case "versionrevision"
                        fileVersionInformation.RevisionVersion = CInt(childIterator.Current.Value)
                    Case "version"
                        fileVersionInformation.Version = childIterator.Current.Value
                End Select
            End While

            Return fileVersionInformation
        Catch InvalidCastException As InvalidCastException
            Return Nothing
        Finally
            If navigator IsNot Nothing Then
                navigator = Nothing
            End If
            If xmlDocument IsNot Nothing Then
                xmlDocument = Nothing
            End If
            ' Disposing the stream here releases the FileShare.None lock on every exit path,
            ' including the early Return Nothing branches.
            If myFileStream IsNot Nothing Then
                myFileStream.Dispose()
            End If
        End Try
    End Function
#End Region

#Region "   Collections Methods"

#Region "   Clipart Collections"

#Region "   Clipart Folder"

    ''' <summary>
    ''' A saved Clipart setting is used only while that folder still exists; otherwise the Clipart
    ''' folder under the startup folder is used, and the choice is stored in the settings. Unlike
    ''' the documents getters, this method never creates the folder. If the startup Clipart folder
    ''' is also missing, it shows a warning and returns an empty string.
    ''' </summary>
    Public Function AcquireClipartFolder() As String
        Dim serviceDirectory As String = FormWorkspace.AppSettings.MyDefaultFolders.Clipart
        If serviceDirectory = String.Empty Then
            serviceDirectory = Application.StartupPath & "\Clipart"
        End If

        If Not Directory.Exists(serviceDirectory) Then
            serviceDirectory = Application.StartupPath & "\Clipart"
            If Not Directory.Exists(serviceDirectory) Then
                ShowWarningMessage("The clipart folder could not be located.")
                Return String.Empty
            End If
        End If

        FormWorkspace.AppSettings.MyDefaultFolders.Clipart = serviceDirectory

        Return serviceDirectory
    End Function

    ''' <summary>
    ''' Resets the Clipart setting to the startup Clipart folder when that folder exists, and
    ''' returns that path whether or not it exists.
    ''' </summary>
    Public Function AcquireOriginalClipartFolder() As String
        Dim serviceDirectory As String = Application.StartupPath & "\Clipart"

        If (Directory.Exists(serviceDirectory.Trim())) Then
            FormWorkspace.AppSettings.MyDefaultFolders.Clipart = serviceDirectory.Trim()
        End If
        Return serviceDirectory.Trim()
    End Function


#End Region

#Region "   Clipart Folder"

    ''' <summary>
    ''' True only for a non-blank path to an existing folder that directly contains at least one
    ''' image file; subfolders are not searched.
    ''' </summary>
    Public Function IsSafeClipartFolder(ByVal clipartFolder As String) As Boolean
        If clipartFolder.Trim() = String.Empty Then Return False
        If Not Directory.Exists(clipartFolder.Trim()) Then Return False
        If FolderHasImages(clipartFolder.Trim()) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Lists the folder's files and stops at the first one whose extension matches the image
    ''' pattern. Each alternative is anchored with $ and case is ignored, so .JPG and .Tiff pass,
    ''' while a file ending in .png.bak, whose Extension is .bak, does not. A listing error or an
    ''' empty folder counts as having no images.
    ''' </summary>
    Private Function FolderHasImages(ByVal folder As String) As Boolean

        Dim directoryInfo As IO.DirectoryInfo = _
            New DirectoryInfo(folder)
        Dim fileInfosInSourceDirectory As FileInfo() = Nothing

        Dim GraphicExtensionsRegex As Regex = New Regex("\.bmp$" + "|\.gif$" + "|\.jpg$" + "|\.jpeg$" + "|\.wmf$" + "|\.emf$" + "|\.png$" + "|\.tif$" + "|\.tiff$", RegexOptions.IgnoreCase)

        Try
            fileInfosInSourceDirectory = directoryInfo.GetFiles("*.*")

        Catch SecurityException As System.Security.SecurityException
            Return False
        Catch ArgumentNullException As ArgumentNullException
            Return False
        Catch ArgumentException As ArgumentException
            Return False
        Catch DirectoryNotFoundException As System.IO.DirectoryNotFoundException
            Return False
        Catch IOException As IOException
            Return False
        Catch UnauthorizedAccessException As UnauthorizedAccessException
            Return False
        End Try

        If fileInfosInSourceDirectory Is Nothing Then
            Return False
        End If

        If fileInfosInSourceDirectory.Length = 0 Then
            Return False
        End If

        Dim fileInfoEntry As FileInfo
        For Each fileInfoEntry In fileInfosInSourceDirectory

            If GraphicExtensionsRegex.IsMatch(fileInfoEntry.Extension) Then
                Return True
            End If

        Next fileInfoEntry

        Return False

    End Function

#End Region

    ''' <summary>
    ''' Returns the path unchanged when it names an existing file and an empty string otherwise, so
    ''' callers can use emptiness as their only test.
    ''' </summary>
    Public Function VerifyFilePath(ByVal filePath As String) As String

        If filePath = String.Empty Then Return String.Empty

        If Not File.Exists(filePath) Then Return String.Empty

        Return filePath
    End Function

#End Region

#Region "   Refresh Methods"

    ''' <summary>
    ''' Copies the .vqr files from the Epigraphs folder under the startup folder into the user's
    ''' Epigraphs folder. Files that already exist in the destination are left untouched, and
    ''' nothing happens when the startup folder is missing.
    ''' </summary>
    Public Sub RefreshEpigraphsFolder()
        Dim folderPath As String = AcquireEpigraphsFolder()
        Dim originalImagesFolder As String = Application.StartupPath & "\Epigraphs"

        ' Checking first matters because PlaceFiles passes the source through DirectoryExists and
        ' would otherwise create an empty source folder.
        If Not Directory.Exists(originalImagesFolder) Then Return

        PlaceFiles(originalImagesFolder, folderPath, ".vqr")
    End Sub

    ''' <summary>
    ''' Same as RefreshEpigraphsFolder for the .xml files in Number Words; the destination lies
    ''' under the Data folder.
    ''' </summary>
    Public Sub RefreshNumberWordsFolder()
        Dim folderPath As String = AcquireNumberWordsFolder()
        Dim originalImagesFolder As String = Application.StartupPath & "\Number Words"

        If Not Directory.Exists(originalImagesFolder) Then Return

        PlaceFiles(originalImagesFolder, folderPath, ".xml")
    End Sub

    ''' <summary>
    ''' Same as RefreshEpigraphsFolder for the .xml files in Currency Collections.
    ''' </summary>
    Public Sub RefreshCurrencyCollectionsFolder()
        Dim folderPath As String = AcquireCurrencyCollectionsFolder()
        Dim originalImagesFolder As String = Application.StartupPath & "\Currency Collections"

        If Not Directory.Exists(originalImagesFolder) Then Return

        PlaceFiles(originalImagesFolder, folderPath, ".xml")
    End Sub

    ''' <summary>
    ''' Same as RefreshEpigraphsFolder for the .xml files in Small Image Collections.
    ''' </summary>
    Public Sub RefreshSmallImageCollectionsFolder()
        Dim folderPath As String = AcquireSmallImageCollectionsFolder()
        Dim originalImagesFolder As String = Application.StartupPath & "\Small Image Collections"

        If Not Directory.Exists(originalImagesFolder) Then Return

        PlaceFiles(originalImagesFolder, folderPath, ".xml")
    End Sub

    ''' <summary>
    ''' Copies the files that GetFileNames reports for the extension from sourceDir to
    ''' destinationDir, without overwriting. Both folders first go through DirectoryExists, so a
    ''' missing folder is created. An unusable one, such as the empty path a failed Acquire call
    ''' returns, makes the method return False. True means the copy pass ran, not that every copy
    ''' succeeded: a file that fails to copy is skipped and the loop moves on.
    ''' </summary>
    Public Function PlaceFiles(ByVal sourceDir As String, ByVal destinationDir As String, ByVal extension As String) As Boolean

        If DirectoryExists(sourceDir) <> String.Empty Then
            Return False
        End If

        If DirectoryExists(destinationDir) <> String.Empty Then
            Return False
        End If

        Dim arrFiles As String() = GetFileNames(sourceDir, extension)
        ' GetFileNames returns Nothing both when no file matches and when the folder cannot be
        ' listed; either way there is nothing to copy.
        If arrFiles Is Nothing Then
            Return True
        End If

        If arrFiles.Length = 0 Then
            Return True
        End If

        Dim sourceFile As String
        Dim destinationFile As String

        For index As Integer = 0 To arrFiles.Length - 1

            sourceFile = sourceDir & "\" & arrFiles(index)

            destinationFile = destinationDir & "\" & arrFiles(index)

            ' Existing destination files are never replaced, so a refresh only adds files that are
            ' missing.
            If Not File.Exists(destinationFile) Then
                Try
                    File.Copy(sourceFile, destinationFile)
                Catch UnAuthorizedEx As System.UnauthorizedAccessException
                Catch ArgumentNullException As ArgumentNullException
                Catch ArgumentException As ArgumentException
                Catch PathTooLongEx As PathTooLongException
                Catch DirectoryNotFoundException As DirectoryNotFoundException
                Catch FileNotFoundException As FileNotFoundException
                Catch IOException As System.IO.IOException
                Catch NotSupportedException As NotSupportedException
                End Try

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Returns the names, with extension, of the files directly in the folder whose extension
    ''' equals the given one, which must include its dot, as in .xml. It returns Nothing when none
    ''' match or the folder cannot be listed. Each name is rebuilt by dropping its last four
    ''' characters and appending the extension, so quotations.vqr becomes quotations followed by
    ''' .vqr.
    ''' </summary>
    Public Function GetFileNames(ByVal directory As String, ByVal extension As String) As String()

        Dim directoryInfo As IO.DirectoryInfo = _
            New DirectoryInfo(directory)
        Dim fileInfosInSourceDirectory As FileInfo() = Nothing

        Try
            fileInfosInSourceDirectory = directoryInfo.GetFiles()

        Catch SecurityException As System.Security.SecurityException
            Return Nothing
        Catch ArgumentNullException As ArgumentNullException
            Return Nothing
        Catch DirectoryNotFoundException As System.IO.DirectoryNotFoundException
            Return Nothing
        End Try

        Dim counter As Integer
        Dim fileNames As String() = Nothing
        Dim fileInfoEntry As FileInfo
        For Each fileInfoEntry In fileInfosInSourceDirectory

            If fileInfoEntry.Extension = extension Then
                ' The array grows by one slot per match. counter starts at 0 because a local
                ' Integer defaults to zero.
                ReDim Preserve fileNames(counter)
                fileNames(counter) = fileInfoEntry.Name.Substring(0, fileInfoEntry.Name.Length - 4) & extension
                counter += 1
            End If

        Next fileInfoEntry

        Return fileNames

    End Function

    ''' <summary>
    ''' Reads a plain text file, turns each non-empty line into an Epigraph whose Text is that line,
    ''' and returns the collection's Clone. It returns Nothing after a warning when the file cannot
    ''' be opened or holds only empty lines. The wait cursor is set before reading begins.
    ''' </summary>
    Public Function ImportEpigraphs(ByVal filePath As String) As TCollection(Of Epigraph)

        Dim myStreamReader As StreamReader = Nothing
        Dim line As String = String.Empty
        Dim strArrLines As String() = Nothing
        Dim numEntries As Integer
        Dim newEpigraphCollection As TCollection(Of Epigraph)
        Dim epigraph As Epigraph

        Try
            myStreamReader = OpenStreamReader(filePath, True)

            If myStreamReader Is Nothing Then
                Call ShowWarningMessage("File cannot be read.")
                Return Nothing
            End If

            Cursor.Current = Cursors.WaitCursor

            Do
                Try
                    line = myStreamReader.ReadLine()
                    ' In Visual Basic, comparing Nothing with String.Empty gives True, so the
                    ' Nothing that ReadLine returns at end of file is not stored; blank lines are
                    ' dropped by the same test.
                    If line <> String.Empty Then

                        ReDim Preserve strArrLines(numEntries)
                        strArrLines(numEntries) = line
                        numEntries += 1
                    End If
                Catch IOException As IOException
                Catch OutOfMemoryException As OutOfMemoryException
                End Try

            Loop While line IsNot Nothing


        Finally
            ' The reader is disposed here whether reading finished normally or an exception
            ' escaped the loop.
            If (myStreamReader IsNot Nothing) Then
                myStreamReader.Dispose()
            End If
        End Try

        ' strArrLines stays Nothing for an empty file and for a file whose lines are all empty.
        If strArrLines Is Nothing Then
            Call ShowWarningMessage("File has no readable data.")
            Return Nothing
        End If

        newEpigraphCollection = New TCollection(Of Epigraph)
        epigraph = Nothing

        Try

            For index As Integer = 0 To numEntries - 1

                If strArrLines(index) <> String.Empty Then
                    epigraph = New Epigraph
                    epigraph.Text = strArrLines(index)

                    newEpigraphCollection.Add(epigraph)

                End If

            Next

            Return CType(newEpigraphCollection.Clone, TCollection(Of Epigraph))

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Returns only the file name with its extension, such as riddles.vqr for a path ending in
    ''' \Epigraphs\riddles.vqr. It returns an empty string when the path is empty or the file does
    ''' not exist.
    ''' </summary>
    Public Function GetFileNameFromPath(ByVal myFilePath As String) As String
        Dim fileName As String = String.Empty
        If myFilePath <> String.Empty Then
            If File.Exists(myFilePath) Then
                fileName = System.IO.Path.GetFileName(myFilePath)
            End If
        End If
        Return fileName

    End Function
#End Region

#End Region


End Module
