' Builds and holds the font for each kind of document element, plus a default font and an editor
' font, and hands the set to XmlUtilities for saving and loading. The constructor fills every
' field: the editor font copies the system message box font at 9.75 points, the default comes from
' FontUtilities at size 12, and each element font reuses the default's name and style with either
' the default's size or a fixed one. After that the properties are plain get/set pairs, and
' WriteProperties and ReadProperties share the "DocumentFonts" tag.
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

Public Class DocumentFonts
    'Document Global Properties
    Private _defaultFont As Font
    Private _defaultEditorFont As Font
    Private _fontExercises As Font
    Private _fontInstructions As Font
    Private _fontNumbering As Font
    Private _fontAnswerBanks As Font
    Private _fontTitles As Font
    Private _fontTextBlocks As Font
    Private _fontEpigraphs As Font
    Private _fontTitleGroupFields As Font
    Private _fontTitleGroupTitle As Font
    Private _fontTitleGroupEpigraph As Font
    Private _fontTitleGroupInstructions As Font
    Private _fontGridLabels As Font
    Private _fontNumberLineLabels As Font
    Private _fontHeaderFooter As Font

    ''' <summary>
    ''' DefaultFont supplies name and style to the element fonts only while the constructor runs;
    ''' assigning a new default later leaves the fonts already built from it unchanged.
    ''' </summary>
    <Browsable(True)>
    Public Property DefaultFont As Font
        Get
            Return _defaultFont
        End Get
        Set(ByVal value As Font)
            _defaultFont = value
        End Set
    End Property

    <Browsable(True)>
    Public Property DefaultEditorFont As Font
        Get
            Return _defaultEditorFont
        End Get
        Set(ByVal value As Font)
            _defaultEditorFont = value
        End Set
    End Property

    <Browsable(True)>
    Public Property FontExercises As Font
        Get
            Return _fontExercises
        End Get
        Set(ByVal font As Font)
            _fontExercises = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontInstructions As Font
        Get
            Return _fontInstructions
        End Get
        Set(ByVal font As Font)
            _fontInstructions = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontNumbering As Font
        Get
            Return _fontNumbering
        End Get
        Set(ByVal font As Font)
            _fontNumbering = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontAnswerBanks As Font
        Get
            Return _fontAnswerBanks
        End Get
        Set(ByVal font As Font)
            _fontAnswerBanks = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontTitles As Font
        Get
            Return _fontTitles
        End Get
        Set(ByVal font As Font)
            _fontTitles = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontTextBlocks As Font
        Get
            Return _fontTextBlocks
        End Get
        Set(ByVal font As Font)
            _fontTextBlocks = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontEpigraphs As Font
        Get
            Return _fontEpigraphs
        End Get
        Set(ByVal font As Font)
            _fontEpigraphs = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontTitleGroupFields As Font
        Get
            Return _fontTitleGroupFields
        End Get
        Set(ByVal font As Font)
            _fontTitleGroupFields = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontTitleGroupTitle As Font
        Get
            Return _fontTitleGroupTitle
        End Get
        Set(ByVal font As Font)
            _fontTitleGroupTitle = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontTitleGroupEpigraph As Font
        Get
            Return _fontTitleGroupEpigraph
        End Get
        Set(ByVal font As Font)
            _fontTitleGroupEpigraph = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontTitleGroupInstructions As Font
        Get
            Return _fontTitleGroupInstructions
        End Get
        Set(ByVal font As Font)
            _fontTitleGroupInstructions = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontGridLabels As Font
        Get
            Return _fontGridLabels
        End Get
        Set(ByVal font As Font)
            _fontGridLabels = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontNumberLineLabels As Font
        Get
            Return _fontNumberLineLabels
        End Get
        Set(ByVal font As Font)
            _fontNumberLineLabels = font
        End Set
    End Property
    <Browsable(True)>
    Public Property FontHeaderFooter As Font
        Get
            Return _fontHeaderFooter
        End Get
        Set(ByVal font As Font)
            _fontHeaderFooter = font
        End Set
    End Property


    Sub New()
        ' The system font is read inside Using so that it is disposed once its name and style are
        ' copied; the font built from them is a separate object and stays usable. This Font
        ' constructor takes its size in points, so 9.75 here means 9.75 points.
        Using defaultEditorFontSystem As Font = SystemFonts.MessageBoxFont
            DefaultEditorFont = New Font(defaultEditorFontSystem.Name, 9.75, defaultEditorFontSystem.Style)
        End Using

        ' DefaultFont has to be set here, before the lines below read its Name, Size and Style;
        ' moving any of them above this line would make it read a property that is still Nothing.
        DefaultFont = FontUtilities.GetFullStyleSansSerifFont(12)

        ' Each element gets its own new Font instead of sharing the DefaultFont reference. For
        ' example, if DefaultFont comes back at 12, exercises, numbering, answer banks and
        ' epigraphs all come out at 12 as well.
        FontExercises = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontNumbering = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontAnswerBanks = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontEpigraphs = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)

        ' Titles keep the default's name and style but use a fixed 18, which does not follow
        ' DefaultFont.Size; the title group title below is fixed at 24 in the same way.
        FontTitles = New Font(DefaultFont.Name, 18, DefaultFont.Style)

        FontTextBlocks = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontInstructions = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)

        FontTitleGroupFields = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontTitleGroupTitle = New Font(DefaultFont.Name, 24, DefaultFont.Style)
        FontTitleGroupEpigraph = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontTitleGroupInstructions = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)

        ' Grid labels at 8, number line labels at 9 and the header/footer at 10 are likewise fixed
        ' sizes that ignore the default's size.
        FontGridLabels = New Font(DefaultFont.Name, 8, DefaultFont.Style)
        FontNumberLineLabels = New Font(DefaultFont.Name, 9, DefaultFont.Style)

        FontHeaderFooter = New Font(DefaultFont.Name, 10, DefaultFont.Style)
    End Sub

    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer = XmlUtilities.WriteProperties(writer, Me, "DocumentFonts")
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Loads under the same "DocumentFonts" tag that WriteProperties uses. A Nothing iterator
    ''' leaves the constructor's fonts in place, just as a Nothing writer above is returned
    ''' unchanged with nothing written.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "DocumentFonts")
        End If
    End Sub

End Class
