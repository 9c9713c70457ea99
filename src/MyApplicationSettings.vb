Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
''' <summary>
''' Holds the user preferences and saves them to or loads them from appsettings.xml. Scalar settings
''' carry Browsable(True). Object-valued members do not, and each is written as its own section by
''' its own WriteProperties.
''' </summary>
Public Class MyApplicationSettings
    Implements IDisposable

#Region "Properties"
    ''' <summary>
    ''' Every section object is created along with its field, and WriteProperties and ReadProperties
    ''' call into each one without a Nothing check. Setting any of these section properties to
    ''' Nothing makes saving or loading fail.
    ''' </summary>
    Private _myInfoPops As New InfoPops
    ''' <summary>
    ''' Replacing the section object through this setter takes effect on the next save, because
    ''' WriteProperties reads the property at that moment rather than keeping its own copy of the
    ''' reference.
    ''' </summary>
    Public Property MyInfoPops As InfoPops
        Get
            Return _myInfoPops
        End Get
        Set(value As InfoPops)
            _myInfoPops = value
        End Set
    End Property

    ''' <summary>
    ''' LocationSize's helpers get only the writer or the iterator, so this class chooses no prefix
    ''' for it, unlike ActivityFolders and NumberWordsActive, whose prefixes are passed in from
    ''' here.
    ''' </summary>
    Private _myLocationSize As New LocationSize
    Public Property MyLocationSize As LocationSize
        Get
            Return _myLocationSize
        End Get
        Set(value As LocationSize)
            _myLocationSize = value
        End Set
    End Property
    ''' <summary>
    ''' Written as the first section after the scalar settings. It is also read back first after
    ''' them.
    ''' </summary>
    Private _myFilePaths As New FilePaths
    Public Property MyFilePaths As FilePaths
        Get
            Return _myFilePaths
        End Get
        Set(value As FilePaths)
            _myFilePaths = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True, so with no settings file it stays True. A saved file can replace it during the
    ''' "Settings" pass.
    ''' </summary>
    Private _initialActivation As Boolean = True
    <System.ComponentModel.Browsable(True)>
    Public Property InitialActivation As Boolean
        Get
            Return _initialActivation
        End Get
        Set(value As Boolean)
            _initialActivation = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 10 when no file is loaded. Nothing in this class checks the value against any
    ''' range.
    ''' </summary>
    Private _selectedBackground As Int32 = 10
    <System.ComponentModel.Browsable(True)>
    Public Property SelectedBackground As Int32
        Get
            Return _selectedBackground
        End Get
        Set(value As Int32)
            _selectedBackground = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it is 0 until a saved value is read.
    ''' </summary>
    Private _selectedTheme As Int32
    <System.ComponentModel.Browsable(True)>
    Public Property SelectedTheme As Int32
        Get
            Return _selectedTheme
        End Get
        Set(value As Int32)
            _selectedTheme = value
        End Set
    End Property

    ''' <summary>
    ''' Its helpers take the prefix as an argument, and both calls in this class pass
    ''' "NumberWordsActive", the property's own name.
    ''' </summary>
    Private _numberWordsActive As New NumberWords
    Public Property NumberWordsActive As NumberWords
        Get
            Return _numberWordsActive
        End Get
        Set(value As NumberWords)
            _numberWordsActive = value
        End Set
    End Property

    ''' <summary>
    ''' Written right after NumberWordsActive and before MyDocumentColors, and read in the same
    ''' relative position.
    ''' </summary>
    Private _myDocumentFonts As New DocumentFonts
    Public Property MyDocumentFonts As DocumentFonts
        Get
            Return _myDocumentFonts
        End Get
        Set(value As DocumentFonts)
            _myDocumentFonts = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other sections, ReadProperties fills this object in place instead of replacing it.
    ''' </summary>
    Private _myDocumentColors As New DocumentColors
    Public Property MyDocumentColors As DocumentColors
        Get
            Return _myDocumentColors
        End Get
        Set(value As DocumentColors)
            _myDocumentColors = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default. As a Browsable string it goes out with the scalar settings under
    ''' "Settings".
    ''' </summary>
    Private _appScreen As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property AppScreen As String
        Get
            Return _appScreen
        End Get
        Set(value As String)
            _appScreen = value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default, so a first run without a saved file has no stored layout string.
    ''' </summary>
    Private _quickAccessLayout As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property QuickAccessLayout As String
        Get
            Return _quickAccessLayout
        End Get
        Set(value As String)
            _quickAccessLayout = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 250 and is kept apart from BarOptionsWidth, which starts at 350.
    ''' </summary>
    Private _barItemsWidth As Int32 = 250 'text
    <System.ComponentModel.Browsable(True)>
    Public Property BarItemsWidth As Int32
        Get
            Return _barItemsWidth
        End Get
        Set(value As Int32)
            _barItemsWidth = value
        End Set
    End Property

    ''' <summary>
    ''' No bounds are enforced here. Any Int32 that is set is saved and read back as given.
    ''' </summary>
    Private _barOptionsWidth As Int32 = 350 'bar/options arrangement
    <System.ComponentModel.Browsable(True)>
    Public Property BarOptionsWidth As Int32
        Get
            Return _barOptionsWidth
        End Get
        Set(value As Int32)
            _barOptionsWidth = value
        End Set
    End Property

    ''' <summary>
    ''' The field is read only through RecentDocuments and is never reassigned in this class, which
    ''' is what keeps the single-instance rule stated on the property.
    ''' </summary>
    Private _recentDocuments As New RecentDocumentCollection
    ''' <summary>
    ''' The collection instance is created once with this object and can't be replaced. Holders of a
    ''' reference keep seeing the same entries, and loading fills this same instance.
    ''' </summary>
    Public ReadOnly Property RecentDocuments As RecentDocumentCollection
        Get
            Return _recentDocuments
        End Get
    End Property

    ''' <summary>
    ''' Starts at 800. This class applies no unit or limit to it.
    ''' </summary>
    Private _defaultImageImportSize As Int32 = 800
    <System.ComponentModel.Browsable(True)>
    Public Property DefaultImageImportSize As Int32
        Get
            Return _defaultImageImportSize
        End Get
        Set(value As Int32)
            _defaultImageImportSize = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as display text including its unit, not as a number.
    ''' </summary>
    Private _defaultImageResolution As String = "220 ppi"
    ''' <summary>
    ''' The setter accepts any text, so a value without the unit, such as "300", is stored and saved
    ''' exactly as given.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    Public Property DefaultImageResolution As String
        Get
            Return _defaultImageResolution
        End Get
        Set(value As String)
            _defaultImageResolution = value
        End Set
    End Property

    ''' <summary>
    ''' False by default and saved with the other scalar settings.
    ''' </summary>
    Private _applyDefaultImageResolutionToSaved As Boolean = False
    <System.ComponentModel.Browsable(True)>
    Public Property ApplyDefaultImageResolutionToSaved As Boolean
        Get
            Return _applyDefaultImageResolutionToSaved
        End Get
        Set(value As Boolean)
            _applyDefaultImageResolutionToSaved = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 70. This is the value in effect when no settings file exists, because
    ''' ReadProperties exits early in that case.
    ''' </summary>
    Private _documentZoom As Int32 = 70
    <System.ComponentModel.Browsable(True)>
    Public Property DocumentZoom As Int32
        Get
            Return _documentZoom
        End Get
        Set(value As Int32)
            _documentZoom = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it starts False.
    ''' </summary>
    Private _autoSpellchecker As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property AutoSpellchecker As Boolean
        Get
            Return _autoSpellchecker
        End Get
        Set(value As Boolean)
            _autoSpellchecker = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under the "ActivityFolders" prefix given at both the write call and the read call.
    ''' TreeViewFolders has no fixed prefix of its own.
    ''' </summary>
    Private _activityFolders As New TreeViewFolders
    Public Property ActivityFolders As TreeViewFolders
        Get
            Return _activityFolders
        End Get
        Set(value As TreeViewFolders)
            _activityFolders = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 3. The setter accepts any Int32, including 0 or a negative number.
    ''' </summary>
    Private _magicDistillerMinChars As Int32 = 3
    <System.ComponentModel.Browsable(True)>
    Public Property MagicDistillerMinChars As Int32
        Get
            Return _magicDistillerMinChars
        End Get
        Set(value As Int32)
            _magicDistillerMinChars = value
        End Set
    End Property

    ''' <summary>
    ''' PrintMenuSettings writes under its own fixed "PrintMenuSettings" prefix. ReadProperties in
    ''' this class passes that same literal when reading, which is what lets the two sides meet.
    ''' </summary>
    Private _myPrintDialogSettings As New PrintMenuSettings
    Public Property MyPrintDialogSettings As PrintMenuSettings
        Get
            Return _myPrintDialogSettings
        End Get
        Set(value As PrintMenuSettings)
            _myPrintDialogSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Both division formats are plain integers with no initializer, so each starts at 0.
    ''' </summary>
    Private _horizontalDivisionFormat As Int32
    <System.ComponentModel.Browsable(True)>
    Public Property HorizontalDivisionFormat As Int32
        Get
            Return _horizontalDivisionFormat
        End Get
        Set(value As Int32)
            _horizontalDivisionFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Like HorizontalDivisionFormat, this is an integer that starts at 0 and is saved with the
    ''' scalar settings.
    ''' </summary>
    Private _verticalDivisionFormat As Int32
    <System.ComponentModel.Browsable(True)>
    Public Property VerticalDivisionFormat As Int32
        Get
            Return _verticalDivisionFormat
        End Get
        Set(value As Int32)
            _verticalDivisionFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text and starts as "of".
    ''' </summary>
    Private _multiplicationOfFormat As String = "of"
    <System.ComponentModel.Browsable(True)>
    Public Property MultiplicationOfFormat As String
        Get
            Return _multiplicationOfFormat
        End Get
        Set(value As String)
            _multiplicationOfFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 2. This class sets no unit for the interval.
    ''' </summary>
    Private _backupInterval As Int32 = 2
    <System.ComponentModel.Browsable(True)>
    Public Property BackupInterval As Int32
        Get
            Return _backupInterval
        End Get
        Set(value As Int32)
            _backupInterval = value
        End Set
    End Property

    ''' <summary>
    ''' The only section whose type comes from the Properties.Common namespace. It is written after
    ''' MyPrintDialogSettings and read back in the same position.
    ''' </summary>
    Private _printSettings As New Properties.Common.PrintSettings
    Public Property PrintSettings As Properties.Common.PrintSettings
        Get
            Return _printSettings
        End Get
        Set(value As Properties.Common.PrintSettings)
            _printSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it starts False.
    ''' </summary>
    Private _globalPrintSettingsActive As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property GlobalPrintSettingsActive As Boolean
        Get
            Return _globalPrintSettingsActive
        End Get
        Set(value As Boolean)
            _globalPrintSettingsActive = value
        End Set
    End Property

    ''' <summary>
    ''' The header and footer defaults are separate section objects, written one after the other
    ''' with the header first.
    ''' </summary>
    Private _defaultDocumentHeaderProperties As New HeaderProperties
    Public Property DefaultDocumentHeaderProperties As HeaderProperties
        Get
            Return _defaultDocumentHeaderProperties
        End Get
        Set(value As HeaderProperties)
            _defaultDocumentHeaderProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Written just before RecentDocuments and read just before it as well.
    ''' </summary>
    Private _defaultDocumentFooterProperties As New FooterProperties
    Public Property DefaultDocumentFooterProperties As FooterProperties
        Get
            Return _defaultDocumentFooterProperties
        End Get
        Set(value As FooterProperties)
            _defaultDocumentFooterProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a name string starting at "Blue" rather than as an enum, so any text is stored and
    ''' saved as given.
    ''' </summary>
    Private _interfaceTheme As String = "Blue"
    <System.ComponentModel.Browsable(True)>
    Public Property InterfaceTheme As String
        Get
            Return _interfaceTheme
        End Get
        Set(value As String)
            _interfaceTheme = value
        End Set
    End Property

    ''' <summary>
    ''' The dictionary is chosen by its display name, which is "English (U.S.)" when nothing has
    ''' been saved.
    ''' </summary>
    Private _spellingDictionaryName As String = "English (U.S.)" 'set as default
    <System.ComponentModel.Browsable(True)>
    Public Property SpellingDictionaryName As String
        Get
            Return _spellingDictionaryName
        End Get
        Set(value As String)
            _spellingDictionaryName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from AutoSpellchecker. Both start False.
    ''' </summary>
    Private _customTextEditorAutoSpell As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property CustomTextEditorAutoSpell As Boolean
        Get
            Return _customTextEditorAutoSpell
        End Get
        Set(value As Boolean)
            _customTextEditorAutoSpell = value
        End Set
    End Property

    ''' <summary>
    ''' A System.Drawing.Color structure that starts at Color.Red and is saved with the scalar
    ''' settings.
    ''' </summary>
    Private _keyColor As System.Drawing.Color = Color.Red
    <System.ComponentModel.Browsable(True)>
    Public Property KeyColor As System.Drawing.Color
        Get
            Return _keyColor
        End Get
        Set(value As System.Drawing.Color)
            _keyColor = value
        End Set
    End Property

    ' NumberingProperties takes its defaults from FormWorkspace.AppSettings, so FormWorkspace creates
    ' this one once AppSettings is set.
    Private _numbering As NumberingProperties
    ''' <summary>
    ''' Starts as Nothing. WriteProperties and ReadProperties both call Numbering directly, so it
    ''' must be assigned before either of them runs.
    ''' </summary>
    Public Property Numbering As NumberingProperties
        Get
            Return _numbering
        End Get
        Set(value As NumberingProperties)
            _numbering = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True, so digit grouping is on for a fresh setup.
    ''' </summary>
    Private _digitGrouping As Boolean = True 'default to must be on
    <System.ComponentModel.Browsable(True)>
    Public Property DigitGrouping As Boolean
        Get
            Return _digitGrouping
        End Get
        Set(value As Boolean)
            _digitGrouping = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True, as SaveElementOptionsOnClose does below.
    ''' </summary>
    Private _makeDefaultHeaderFooterOnClose As Boolean = True 'should be set to true by default
    <System.ComponentModel.Browsable(True)>
    Public Property MakeDefaultHeaderFooterOnClose As Boolean
        Get
            Return _makeDefaultHeaderFooterOnClose
        End Get
        Set(value As Boolean)
            _makeDefaultHeaderFooterOnClose = value
        End Set
    End Property

    Private _saveElementOptionsOnClose As Boolean = True 'should be set to true by default
    <System.ComponentModel.Browsable(True)>
    Public Property SaveElementOptionsOnClose As Boolean
        Get
            Return _saveElementOptionsOnClose
        End Get
        Set(value As Boolean)
            _saveElementOptionsOnClose = value
        End Set
    End Property

    ''' <summary>
    ''' Written after MyDocumentColors and read right after it.
    ''' </summary>
    Private _myBackgroundProperties As New BackgroundProperties
    Public Property MyBackgroundProperties As BackgroundProperties
        Get
            Return _myBackgroundProperties
        End Get
        Set(value As BackgroundProperties)
            _myBackgroundProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Together, the four DefaultAnswerLine settings start as a visible, solid, black line of width
    ''' 1.
    ''' </summary>
    Private _defaultAnswerLineWidth As Int32 = 1
    <System.ComponentModel.Browsable(True)>
    Public Property DefaultAnswerLineWidth As Int32
        Get
            Return _defaultAnswerLineWidth
        End Get
        Set(value As Int32)
            _defaultAnswerLineWidth = value
        End Set
    End Property

    Private _defaultAnswerLineVisibility As Boolean = True
    <System.ComponentModel.Browsable(True)>
    Public Property DefaultAnswerLineVisibility As Boolean
        Get
            Return _defaultAnswerLineVisibility
        End Get
        Set(value As Boolean)
            _defaultAnswerLineVisibility = value
        End Set
    End Property

    ''' <summary>
    ''' DashStyle comes from System.Drawing.Drawing2D, imported at the top of the file. Its enum
    ''' value is saved with the scalar settings.
    ''' </summary>
    Private _defaultAnswerLineDashStyle As Drawing2D.DashStyle = DashStyle.Solid
    <System.ComponentModel.Browsable(True)>
    Public Property DefaultAnswerLineDashStyle As Drawing2D.DashStyle
        Get
            Return _defaultAnswerLineDashStyle
        End Get
        Set(value As Drawing2D.DashStyle)
            _defaultAnswerLineDashStyle = value
        End Set
    End Property

    Private _defaultAnswerLineColor As Color = Color.Black
    <System.ComponentModel.Browsable(True)>
    Public Property DefaultAnswerLineColor As Color
        Get
            Return _defaultAnswerLineColor
        End Get
        Set(value As Color)
            _defaultAnswerLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Written and read under the fixed "DefaultFolders" prefix that DefaultFolders sets
    ''' internally.
    ''' </summary>
    Private _myDefaultFolders As New DefaultFolders
    Public Property MyDefaultFolders As DefaultFolders
        Get
            Return _myDefaultFolders
        End Get
        Set(value As DefaultFolders)
            _myDefaultFolders = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True.
    ''' </summary>
    Private _showEvaluationMode As Boolean = True
    <System.ComponentModel.Browsable(True)>
    Public Property ShowEvaluationMode As Boolean
        Get
            Return _showEvaluationMode
        End Get
        Set(value As Boolean)
            _showEvaluationMode = value
        End Set
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Saves every setting to appsettings.xml in one pass. It writes an XML header, a namespaced
    ''' root element, application info, this object's scalar settings, and then each section object
    ''' in a fixed order before closing the root. Handled open, write and close errors end the save
    ''' silently, so a caller cannot tell a failed save from a successful one.
    ''' </summary>
    Public Sub WriteProperties()
        ' Saving and loading build the same path: one appsettings.xml file in the folder returned
        ' by AcquireApplicationDataPath.
        Dim configFile As String = FileUtilities.AcquireApplicationDataPath() & "\appsettings.xml"
        If configFile = ("").ToString Then Exit Sub
        ' Declared outside the Try so the Finally block can dispose it however the method exits.
        Dim fileStream As FileStream = Nothing
        Try
            ' A Nothing stream means the file could not be opened for writing, and the save is
            ' skipped silently.
            fileStream = FileUtilities.OpenFileStreamWrite(configFile, False)
            If fileStream Is Nothing Then Exit Sub
            ' Declared before its own Try so the Catch branches can exit while it is still unset.
            Dim writer As XmlTextWriter = Nothing
            Try
                ' Encoding.Unicode writes UTF-16 with a byte order mark, which XmlDocument.Load
                ' detects when reading back. The constructor rejects a null or non-writable
                ' stream, and in both cases the save is dropped without writing.
                writer = New XmlTextWriter(fileStream, System.Text.Encoding.Unicode)
            Catch ex As ArgumentNullException
                ' Exit Sub here still runs the outer Finally block, so the stream opened above is
                ' disposed on this path too.
                Exit Sub
            Catch ex As ArgumentException
                Exit Sub
            End Try
            ' Failures while writing are swallowed. The caller gets no signal, and the file keeps
            ' whatever reached the stream before the failure.
            Try
                ' Each section helper takes the writer and hands one back. Reassigning keeps the
                ' chain on whatever each helper returns, and the calls set the order of sections
                ' in the file.
                writer = XmlUtilities.WriteXmlDocHeader(writer)
                ' The root element name and namespace must match the SelectChildren call in
                ' ReadProperties, or a saved file loads none of its sections.
                writer.WriteStartElement("ApplicationSettings", "http://www.zallalor.com")
                ' Passes the same "ApplicationSettings" name as the root element. Because it
                ' follows WriteStartElement, what it writes lands inside the root.
                writer = XmlUtilities.WriteApplicationInfo(writer, "ApplicationSettings")
                ' Writes this object's own scalar settings under the "Settings" prefix.
                ' ReadProperties uses the same string, so the two must change together.
                writer = XmlUtilities.WriteProperties(writer, Me, "Settings")
                ' Each call from here on writes one section in turn. ReadProperties calls the
                ' matching readers on a single iterator positioned at the root.
                writer = MyFilePaths.WriteProperties(writer)
                writer = MyLocationSize.WriteProperties(writer)
                writer = MyPrintDialogSettings.WriteProperties(writer)
                writer = PrintSettings.WriteProperties(writer)
                ' TreeViewFolders has no fixed prefix, so the string passed here is its section
                ' name in the file.
                writer = ActivityFolders.WriteProperties(writer, "ActivityFolders")
                writer = DefaultDocumentHeaderProperties.WriteProperties(writer)
                writer = DefaultDocumentFooterProperties.WriteProperties(writer)
                ' Writes the same collection instance that ReadProperties fills, since
                ' RecentDocuments cannot be replaced.
                writer = RecentDocuments.WriteProperties(writer)
                ' Numbering has no initializer, so this call needs it to have been assigned by
                ' this point.
                writer = Numbering.WriteProperties(writer)
                writer = NumberWordsActive.WriteProperties(writer, "NumberWordsActive")
                writer = MyDocumentFonts.WriteProperties(writer)
                writer = MyDocumentColors.WriteProperties(writer)
                writer = MyBackgroundProperties.WriteProperties(writer)
                writer = MyDefaultFolders.WriteProperties(writer)
                writer = MyInfoPops.WriteProperties(writer)
                ' Closes the root element opened by WriteStartElement. WriteEndDocument then ends
                ' the document.
                writer.WriteEndElement()
                writer.WriteEndDocument()
                ' The writer itself is never closed, so this Flush is what moves its buffered XML
                ' into the stream before the Finally block disposes the stream. Without it the
                ' file can end up empty or cut short.
                writer.Flush()
            Catch ex As ObjectDisposedException
            Catch ex As IOException
            Catch ex As InvalidOperationException
            End Try
        Finally
            ' Disposing the stream can itself throw an IOException while flushing its buffer. That
            ' is swallowed too, so a failed save does not surface from here.
            Try
                If Not fileStream Is Nothing Then
                    fileStream.Dispose()
                End If
            Catch ex As IOException

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Loads appsettings.xml into an XmlDocument and lets each section object read its own values
    ''' from beneath the root element. No section object is replaced; everything is filled in place,
    ''' so references taken before loading stay valid. A missing, unopenable or malformed file
    ''' leaves every current value untouched.
    ''' </summary>
    Public Sub ReadProperties()
        Dim configFile As String = FileUtilities.AcquireApplicationDataPath() & "\appsettings.xml"
        If configFile = (String.Empty).ToString Then Exit Sub
        ' With no settings file the field initializers stay in effect, e.g. DocumentZoom 70,
        ' BarItemsWidth 250 and BackupInterval 2.
        If Not File.Exists(configFile) Then Exit Sub
        ' Opened read-only. If the stream is Nothing, loading stops and the current values are
        ' kept.
        Dim fileStream As FileStream = FileUtilities.OpenFileStreamReadOnly(configFile, False)
        If fileStream Is Nothing Then Exit Sub
        ' Load parses the whole file into memory, so the readers below work on the in-memory tree,
        ' not on the stream.
        Dim myXmlDoc As New XmlDocument
        Try
            ' A file that is not well-formed XML is ignored. The stream is closed and every
            ' setting keeps its current value.
            myXmlDoc.Load(fileStream)
        Catch ex As Xml.XmlException
            fileStream.Close()
            Exit Sub
        End Try

        ' The navigator starts at the document node, so SelectChildren from there looks only at
        ' top-level elements.
        Dim myNavigator As XPathNavigator = myXmlDoc.CreateNavigator
        If myNavigator Is Nothing Then Exit Sub

        ' Selects the root element by name and namespace. MoveNext steps onto it, so each section
        ' reader below works beneath the root.
        Dim myIterator As XPathNodeIterator = myNavigator.SelectChildren("ApplicationSettings", "http://www.zallalor.com")
        myIterator.MoveNext()

        ' Same "Settings" prefix as WriteProperties uses for these scalar values.
        XmlUtilities.ReadProperties(myIterator, Me, "Settings")
        MyFilePaths.ReadProperties(myIterator)
        MyLocationSize.ReadProperties(myIterator)
        ' This literal must equal the fixed prefix used by PrintMenuSettings.WriteProperties,
        ' because its reader takes the prefix from the caller.
        MyPrintDialogSettings.ReadProperties(myIterator, "PrintMenuSettings")
        PrintSettings.ReadProperties(myIterator)
        ' The "ActivityFolders" prefix matches the one passed when writing.
        ActivityFolders.ReadProperties(myIterator, "ActivityFolders")
        DefaultDocumentHeaderProperties.ReadProperties(myIterator)
        DefaultDocumentFooterProperties.ReadProperties(myIterator)
        ' Fills the single collection instance held in _recentDocuments.
        RecentDocuments.ReadProperties(myIterator)
        ' The "NumberWordsActive" prefix matches the one passed when writing.
        NumberWordsActive.ReadProperties(myIterator, "NumberWordsActive")
        MyDocumentFonts.ReadProperties(myIterator)
        MyDocumentColors.ReadProperties(myIterator)
        MyBackgroundProperties.ReadProperties(myIterator)
        ' Read here after MyBackgroundProperties, although it is written after RecentDocuments.
        ' Like the write call, it needs Numbering to be assigned.
        Numbering.ReadProperties(myIterator)
        MyDefaultFolders.ReadProperties(myIterator)
        MyInfoPops.ReadProperties(myIterator)

        ' The values now live in this object and its sections, so closing the file here loses
        ' nothing that was read.
        fileStream.Close()
    End Sub
#End Region
#Region "IDisposeable Interface"
    ''' <summary>
    ''' Starts False and is set by the first call to Dispose.
    ''' </summary>
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeated Dispose calls run the cleanup branch at most once.
        If Not disposedValue Then
            If disposing Then
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' This class declares no finalizer. The call only matters for a derived class that adds
        ' one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
''' <summary>
''' Defaults give a 780 × 580 window with its top-left corner at (100, 100). The caller picks the
''' prefix, so several windows can be kept in one file under distinct prefixes. The same prefix must
''' be used to read a window back.
''' </summary>
Public Class WindowLocationSize

    Private _width As Int32 = 780
    <System.ComponentModel.Browsable(True)>
    Public Property Width As Int32
        Get
            Return _width
        End Get
        Set(value As Int32)
            _width = value
        End Set
    End Property

    Private _height As Int32 = 580
    <System.ComponentModel.Browsable(True)>
    Public Property Height As Int32
        Get
            Return _height
        End Get
        Set(value As Int32)
            _height = value
        End Set
    End Property

    Private _left As Int32 = 100
    <System.ComponentModel.Browsable(True)>
    Public Property Left As Int32
        Get
            Return _left
        End Get
        Set(value As Int32)
            _left = value
        End Set
    End Property

    Private _top As Int32 = 100
    <System.ComponentModel.Browsable(True)>
    Public Property Top As Int32
        Get
            Return _top
        End Get
        Set(value As Int32)
            _top = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a plain Int32 that starts at 0, not as an enum type.
    ''' </summary>
    Private _windowState As Int32 = 0
    <System.ComponentModel.Browsable(True)>
    Public Property WindowState As Int32
        Get
            Return _windowState
        End Get
        Set(value As Int32)
            _windowState = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 450 and is saved with the window's other values under the same prefix.
    ''' </summary>
    Private _splitterDistance As Int32 = 450 ' splitcontainer distance
    <System.ComponentModel.Browsable(True)>
    Public Property SplitterDistance As Int32
        Get
            Return _splitterDistance
        End Get
        Set(value As Int32)
            _splitterDistance = value
        End Set
    End Property

    Public Function WriteProperties(writer As XmlTextWriter, prefix As String) As XmlTextWriter
        ' A Nothing writer yields Nothing, so the caller's chain receives Nothing rather than an
        ' exception from here.
        If writer Is Nothing Then Return Nothing
        writer = XmlUtilities.WriteProperties(writer, Me, prefix)
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator leaves every value of this window as it was.
    ''' </summary>
    Public Sub ReadProperties(iterator As XPathNodeIterator, prefix As String)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, prefix)
    End Sub

End Class
''' <summary>
''' One flag per activity category. All start False except BasicNumberOperations, which starts True.
''' Stored under the prefix the caller passes.
''' </summary>
Public Class TreeViewFolders
    Private _algebra As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Algebra As Boolean
        Get
            Return _algebra
        End Get
        Set(value As Boolean)
            _algebra = value
        End Set
    End Property

    Private _advancedNumberOperations As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property AdvancedNumberOperations As Boolean
        Get
            Return _advancedNumberOperations
        End Get
        Set(value As Boolean)
            _advancedNumberOperations = value
        End Set
    End Property

    Private _basicNumberOperations As Boolean = True
    <System.ComponentModel.Browsable(True)>
    Public Property BasicNumberOperations As Boolean
        Get
            Return _basicNumberOperations
        End Get
        Set(value As Boolean)
            _basicNumberOperations = value
        End Set
    End Property

    ''' <summary>
    ''' Set False explicitly, which matches the other flags that have no initializer.
    ''' </summary>
    Private _custom As Boolean = False
    <System.ComponentModel.Browsable(True)>
    Public Property Custom As Boolean
        Get
            Return _custom
        End Get
        Set(value As Boolean)
            _custom = value
        End Set
    End Property

    Private _tablesAndDrills As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property TablesAndDrills As Boolean
        Get
            Return _tablesAndDrills
        End Get
        Set(value As Boolean)
            _tablesAndDrills = value
        End Set
    End Property

    Private _fractions As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Fractions As Boolean
        Get
            Return _fractions
        End Get
        Set(value As Boolean)
            _fractions = value
        End Set
    End Property

    Private _numberConcepts As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property NumberConcepts As Boolean
        Get
            Return _numberConcepts
        End Get
        Set(value As Boolean)
            _numberConcepts = value
        End Set
    End Property

    Private _numberLines As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property NumberLines As Boolean
        Get
            Return _numberLines
        End Get
        Set(value As Boolean)
            _numberLines = value
        End Set
    End Property

    Private _numeration As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Numeration As Boolean
        Get
            Return _numeration
        End Get
        Set(value As Boolean)
            _numeration = value
        End Set
    End Property

    Private _ratioPercent As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property RatioPercent As Boolean
        Get
            Return _ratioPercent
        End Get
        Set(value As Boolean)
            _ratioPercent = value
        End Set
    End Property

    Private _time As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Time As Boolean
        Get
            Return _time
        End Get
        Set(value As Boolean)
            _time = value
        End Set
    End Property

    Private _geometry As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Geometry As Boolean
        Get
            Return _geometry
        End Get
        Set(value As Boolean)
            _geometry = value
        End Set
    End Property

    Private _puzzles As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Puzzles As Boolean
        Get
            Return _puzzles
        End Get
        Set(value As Boolean)
            _puzzles = value
        End Set
    End Property

    Private _measurement As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Measurement As Boolean
        Get
            Return _measurement
        End Get
        Set(value As Boolean)
            _measurement = value
        End Set
    End Property

    Private _graphPaper As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property GraphPaper As Boolean
        Get
            Return _graphPaper
        End Get
        Set(value As Boolean)
            _graphPaper = value
        End Set
    End Property

    Private _graphing As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Graphing As Boolean
        Get
            Return _graphing
        End Get
        Set(value As Boolean)
            _graphing = value
        End Set
    End Property

    Private _coordinates As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Coordinates As Boolean
        Get
            Return _coordinates
        End Get
        Set(value As Boolean)
            _coordinates = value
        End Set
    End Property

    Private _consumerMath As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property ConsumerMath As Boolean
        Get
            Return _consumerMath
        End Get
        Set(value As Boolean)
            _consumerMath = value
        End Set
    End Property

    Private _probability As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property Probability As Boolean
        Get
            Return _probability
        End Get
        Set(value As Boolean)
            _probability = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing writer yields Nothing, so a chain that passes in a Nothing writer keeps passing
    ''' Nothing along.
    ''' </summary>
    Public Function WriteProperties(writer As XmlTextWriter, prefix As String) As XmlTextWriter
        If writer Is Nothing Then Return Nothing
        writer = XmlUtilities.WriteProperties(writer, Me, prefix)
        Return writer
    End Function

    ''' <summary>
    ''' The prefix must match the one used when writing. MyApplicationSettings passes
    ''' "ActivityFolders" to both calls.
    ''' </summary>
    Public Sub ReadProperties(iterator As XPathNodeIterator, prefix As String)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, prefix)
    End Sub
End Class
''' <summary>
''' PrintDocuments and PrintAnswerKeys start at 1 and Collate starts True. Writing always uses the
''' fixed "PrintMenuSettings" prefix, while reading uses the prefix the caller supplies.
''' </summary>
Public Class PrintMenuSettings
    ''' <summary>
    ''' Has no initializer, so it is False until a value is read.
    ''' </summary>
    Private _saveCopySettings As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property SaveCopySettings As Boolean
        Get
            Return _saveCopySettings
        End Get
        Set(value As Boolean)
            _saveCopySettings = value
        End Set
    End Property

    Private _printDocuments As Int32 = 1
    <System.ComponentModel.Browsable(True)>
    Public Property PrintDocuments As Int32
        Get
            Return _printDocuments
        End Get
        Set(value As Int32)
            _printDocuments = value
        End Set
    End Property

    Private _printAnswerKeys As Int32 = 1
    <System.ComponentModel.Browsable(True)>
    Public Property PrintAnswerKeys As Int32
        Get
            Return _printAnswerKeys
        End Get
        Set(value As Int32)
            _printAnswerKeys = value
        End Set
    End Property

    Private _collate As Boolean = True
    <System.ComponentModel.Browsable(True)>
    Public Property Collate As Boolean
        Get
            Return _collate
        End Get
        Set(value As Boolean)
            _collate = value
        End Set
    End Property

    ''' <summary>
    ''' The prefix is fixed here, unlike ReadProperties below, which takes one from the caller.
    ''' </summary>
    Public Function WriteProperties(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return Nothing
        writer = XmlUtilities.WriteProperties(writer, Me, "PrintMenuSettings")
        Return writer
    End Function

    ''' <summary>
    ''' To read back what WriteProperties saved, the caller must pass "PrintMenuSettings", as
    ''' MyApplicationSettings.ReadProperties does.
    ''' </summary>
    Public Sub ReadProperties(iterator As XPathNodeIterator, prefix As String)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, prefix)
    End Sub

End Class
''' <summary>
''' One folder path per content kind, all empty by default. Saved and read under the same
''' "DefaultFolders" prefix.
''' </summary>
Public Class DefaultFolders

    ''' <summary>
    ''' Each folder path starts empty, and this class does not check that a path exists.
    ''' </summary>
    Private _templates As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Templates As String
        Get
            Return _templates
        End Get
        Set(value As String)
            _templates = value
        End Set
    End Property

    Private _clipart As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Clipart As String
        Get
            Return _clipart
        End Get
        Set(value As String)
            _clipart = value
        End Set
    End Property

    Private _smallImages As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property SmallImages As String
        Get
            Return _smallImages
        End Get
        Set(value As String)
            _smallImages = value
        End Set
    End Property

    Private _epigraphs As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Epigraphs As String
        Get
            Return _epigraphs
        End Get
        Set(value As String)
            _epigraphs = value
        End Set
    End Property

    Private _currency As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Currency As String
        Get
            Return _currency
        End Get
        Set(value As String)
            _currency = value
        End Set
    End Property

    ''' <summary>
    ''' This String property shares its name with the NumberWords type used by
    ''' MyApplicationSettings.NumberWordsActive. Inside this class, the name refers to this
    ''' property.
    ''' </summary>
    Private _numberWords As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property NumberWords As String
        Get
            Return _numberWords
        End Get
        Set(value As String)
            _numberWords = value
        End Set
    End Property

    Private _data As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Data As String
        Get
            Return _data
        End Get
        Set(value As String)
            _data = value
        End Set
    End Property

    Private _importEpigraphs As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property ImportEpigraphs As String
        Get
            Return _importEpigraphs
        End Get
        Set(value As String)
            _importEpigraphs = value
        End Set
    End Property

    Private _documents As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Documents As String
        Get
            Return _documents
        End Get
        Set(value As String)
            _documents = value
        End Set
    End Property

    ''' <summary>
    ''' Hands this object, with its nine folder properties, to XmlUtilities under the one fixed
    ''' prefix.
    ''' </summary>
    Public Function WriteProperties(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return Nothing
        writer = XmlUtilities.WriteProperties(writer, Me, "DefaultFolders")
        Return writer
    End Function

    ''' <summary>
    ''' Uses the same literal as WriteProperties, so callers supply no prefix and cannot get it out
    ''' of step.
    ''' </summary>
    Public Sub ReadProperties(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "DefaultFolders")
    End Sub
End Class
