Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

''' <summary>
''' Holds the paths of the data files the worksheet generators draw on: templates for each operation
''' and for interest and wages, word problem templates, names and objects, shopping items, graph
''' labels, currency, epigraphs and number words.
''' </summary>
Public Class FilePaths
    'Document Global Properties
    Private _multipleOpsPatternsFilePath As String = String.Empty
    ''' <summary>
    ''' Like every path field below, this starts as String.Empty rather than Nothing, so a getter
    ''' read before any assignment or ReadProperties call returns an empty string instead of a null
    ''' reference.
    ''' </summary>
    Private _templatesAdditionFilePath As String = String.Empty
    Private _templatesMultiplicationFilePath As String = String.Empty
    Private _templatesDivisionFilePath As String = String.Empty
    ''' <summary>
    ''' This holds the path for general word problem templates, kept apart from the per-operation
    ''' template paths above and below it, so each generator can be pointed at its own file.
    ''' </summary>
    Private _wordProblemTemplatesFilePath As String = String.Empty
    Private _customQuestionsFilePath As String = String.Empty
    Private _templatesSubtractionFilePath As String = String.Empty
    Private _templatesSimpleInterestFilePath As String = String.Empty
    Private _templatesCompoundInterestFilePath As String = String.Empty
    Private _templatesWagesFilePath As String = String.Empty
    Private _smallImageCollectionFilePath As String = String.Empty
    Private _problemObjectsFilePath As String = String.Empty
    Private _problemNamesFilePath As String = String.Empty
    Private _shoppingItemsFilePath As String = String.Empty
    Private _lineGraphDataLabelsFilePath As String = String.Empty
    Private _barGraphDataLabelsFilePath As String = String.Empty
    Private _equationsIPatternsFilePath As String = String.Empty
    Private _definedVariablePatternsFilePath As String = String.Empty
    Private _currentCurrencyCollectionFilePath As String = String.Empty
    Private _currentEpigraphsFilePath As String = String.Empty
    ''' <summary>
    ''' This is the last of the backing fields, and each one is exposed only through its matching
    ''' property.
    ''' </summary>
    Private _numberWordsFilePath As String = String.Empty

    ''' <summary>
    ''' The constructor does nothing, because all defaults come from the field initializers.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Browsable(True) keeps the property visible when the object is shown in a PropertyGrid.
    ''' </summary>
    <Browsable(True)>
    Public Property MultipleOpsPatternsFilePath As String
        Get
            ' The getter returns the stored string exactly as it was set or read, with no
            ' trimming, expansion of relative paths or check that the file exists.
            Return _multipleOpsPatternsFilePath
        End Get
        Set(ByVal value As String)
            ' The setter takes any string, Nothing included, and stores it as it stands, with no
            ' validation or change notification, so a PropertyGrid edit takes effect at once and
            ' nothing else in this class is told.
            _multipleOpsPatternsFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Browsable(True) is the default for public properties, so removing this attribute would not
    ''' hide the property; hiding one from a PropertyGrid needs Browsable(False).
    ''' </summary>
    <Browsable(True)>
    Public Property TemplatesAdditionFilePath As String
        Get
            ' As with every getter here, an empty result means no path has been set or read yet,
            ' unless an empty string was assigned on purpose.
            Return _templatesAdditionFilePath
        End Get
        Set(ByVal value As String)
            _templatesAdditionFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TemplatesMultiplicationFilePath As String
        Get
            Return _templatesMultiplicationFilePath
        End Get
        Set(ByVal value As String)
            _templatesMultiplicationFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TemplatesDivisionFilePath As String
        Get
            Return _templatesDivisionFilePath
        End Get
        Set(ByVal value As String)
            _templatesDivisionFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property WordProblemTemplatesFilePath As String
        Get
            Return _wordProblemTemplatesFilePath
        End Get
        Set(ByVal value As String)
            _wordProblemTemplatesFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property CustomQuestionsFilePath As String
        Get
            Return _customQuestionsFilePath
        End Get
        Set(ByVal value As String)
            _customQuestionsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TemplatesSubtractionFilePath As String
        Get
            Return _templatesSubtractionFilePath
        End Get
        Set(ByVal value As String)
            ' Subtraction has its own template path, separate from the addition one, so the two
            ' files can differ even though both are plain arithmetic.
            _templatesSubtractionFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TemplatesSimpleInterestFilePath As String
        Get
            Return _templatesSimpleInterestFilePath
        End Get
        Set(ByVal value As String)
            ' Simple and compound interest each have their own template path, so changing one file
            ' leaves the other generator as it was.
            _templatesSimpleInterestFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TemplatesCompoundInterestFilePath As String
        Get
            Return _templatesCompoundInterestFilePath
        End Get
        Set(ByVal value As String)
            _templatesCompoundInterestFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TemplatesWagesFilePath As String
        Get
            Return _templatesWagesFilePath
        End Get
        Set(ByVal value As String)
            _templatesWagesFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property SmallImageCollectionFilePath As String
        Get
            Return _smallImageCollectionFilePath
        End Get
        Set(ByVal value As String)
            ' Like the other setters, this keeps whatever string the caller gives, so a path that
            ' is wrong only shows up when the file is later opened elsewhere.
            _smallImageCollectionFilePath = value
        End Set
    End Property
    
    <Browsable(True)>
    Public Property ProblemObjectsFilePath As String
        Get
            Return _problemObjectsFilePath
        End Get
        Set(ByVal value As String)
            _problemObjectsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property ProblemNamesFilePath As String
        Get
            Return _problemNamesFilePath
        End Get
        Set(ByVal value As String)
            _problemNamesFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property ShoppingItemsFilePath As String
        Get
            Return _shoppingItemsFilePath
        End Get
        Set(ByVal value As String)
            _shoppingItemsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property LineGraphDataLabelsFilePath As String
        Get
            Return _lineGraphDataLabelsFilePath
        End Get
        Set(ByVal value As String)
            _lineGraphDataLabelsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property BarGraphDataLabelsFilePath As String
        Get
            Return _barGraphDataLabelsFilePath
        End Get
        Set(ByVal value As String)
            _barGraphDataLabelsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property EquationsIPatternsFilePath As String
        Get
            ' The property name is kept exactly as it stands, and it is the name a PropertyGrid
            ' shows for this entry.
            Return _equationsIPatternsFilePath
        End Get
        Set(ByVal value As String)
            _equationsIPatternsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property DefinedVariablePatternsFilePath As String
        Get
            Return _definedVariablePatternsFilePath
        End Get
        Set(ByVal value As String)
            _definedVariablePatternsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property CurrentCurrencyCollectionFilePath As String
        Get
            Return _currentCurrencyCollectionFilePath
        End Get
        Set(ByVal value As String)
            ' Assigning a new path here changes only the stored string; any data already loaded
            ' from the old file is not reloaded by this class.
            _currentCurrencyCollectionFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property CurrentEpigraphsFilePath As String
        Get
            Return _currentEpigraphsFilePath
        End Get
        Set(ByVal value As String)
            _currentEpigraphsFilePath = value
        End Set
    End Property

    <Browsable(True)>
    Public Property NumberWordsFilePath As String
        Get
            ' This is the last path property, so any new file path added to the class would follow
            ' the same field, getter, setter and attribute pattern.
            Return _numberWordsFilePath
        End Get
        Set(ByVal value As String)
            _numberWordsFilePath = value
        End Set
    End Property


    ''' <summary>
    ''' Writes all the paths under one "FilePaths" element. A null writer is returned as Nothing and
    ''' nothing is written.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlTextWriter) As XmlTextWriter
        ' The guard keeps a null writer away from the helper, so a caller passing Nothing gets
        ' Nothing back and no element is written.
        If myWriter IsNot Nothing Then
            ' The helper's return value replaces the local writer, so the caller should use the
            ' writer this function returns rather than assume it is the same object that was
            ' passed in.
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "FilePaths")
        End If
        ' Returning the writer lets a caller hand the result straight to the next settings
        ' object's WriteProperties call when several sections are written in sequence.
        Return myWriter
    End Function
    ''' <summary>
    ''' The element name must match the one used in WriteProperties. Paths are kept as the strings
    ''' that were saved, and nothing here checks that the files exist. A null iterator leaves the
    ''' current values in place.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As XPathNodeIterator)
        ' The guard returns early on a null iterator, so no helper call is made and the paths set
        ' before this call stay as they were.
        If myIterator IsNot Nothing Then
            ' Me is passed to the helper, so any values read land on this instance's properties
            ' rather than on a new object, and callers holding a reference to this instance see
            ' the loaded paths.
            XmlUtilities.ReadProperties(myIterator, Me, "FilePaths")
        End If
    End Sub
End Class
