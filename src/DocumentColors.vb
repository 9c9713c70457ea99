' Holds one Color for each kind of document element, such as exercises, instructions, titles,
' title group parts, grids, graph and number lines and the header/footer, and hands the whole set
' to XmlUtilities for saving and loading. Every property is a plain get/set over its field, so
' nothing is checked or derived, and a caller changes a color just by assigning it.
' WriteProperties and ReadProperties both pass this object with the tag "DefaultColors", so
' reading looks under the same tag that writing used.
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

Public Class DocumentColors
    'Document Global Properties
    Private _colorExercises As Color = Color.Black
    Private _colorInstructions As Color = Color.Black
    Private _colorNumbering As Color = Color.Black
    Private _colorAnswerBanks As Color = Color.Black
    Private _colorTitles As Color = Color.Black
    Private _colorTextBlocks As Color = Color.Black
    Private _colorEpigraphs As Color = Color.Black
    Private _colorTitleGroupFields As Color = Color.Black
    Private _colorTitleGroupTitle As Color = Color.Black
    Private _colorTitleGroupEpigraph As Color = Color.Black
    Private _colorTitleGroupInstructions As Color = Color.Black
    ''' <summary>
    ''' Grid labels and grid lines are the only colors that do not start black: labels start dim
    ''' gray and lines start silver, so a new instance has this scheme before any saved colors are
    ''' loaded.
    ''' </summary>
    Private _colorGridLabels As Color = Color.DimGray
    Private _colorGridLines As Color = Color.Silver

    Private _colorGraphLines As Color = Color.Black
    Private _colorNumberLines As Color = Color.Black
    Private _colorNumberLineLabels As Color = Color.Black
    Private _colorHeaderFooter As Color = Color.Black


    ''' <summary>
    ''' Browsable(True) keeps the property visible in property grids and designers that honor the
    ''' attribute. Color is an immutable structure, so a value taken from the getter cannot be
    ''' changed in place; a new color takes effect only by assigning the property.
    ''' </summary>
    <Browsable(True)>
    Public Property ColorExercises As Color
        Get
            Return _colorExercises
        End Get
        Set(ByVal color As Color)
            _colorExercises = color
        End Set
    End Property

    <Browsable(True)>
    Public Property ColorInstructions As Color
        Get
            Return _colorInstructions
        End Get
        Set(ByVal color As Color)
            _colorInstructions = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorNumbering As Color
        Get
            Return _colorNumbering
        End Get
        Set(ByVal color As Color)
            _colorNumbering = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorAnswerBanks As Color
        Get
            Return _colorAnswerBanks
        End Get
        Set(ByVal color As Color)
            _colorAnswerBanks = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorTitles As Color
        Get
            Return _colorTitles
        End Get
        Set(ByVal color As Color)
            _colorTitles = color
        End Set
    End Property

    <Browsable(True)>
    Public Property ColorTextBlocks As Color
        Get
            Return _colorTextBlocks
        End Get
        Set(ByVal color As Color)
            _colorTextBlocks = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorEpigraphs As Color
        Get
            Return _colorEpigraphs
        End Get
        Set(ByVal color As Color)
            _colorEpigraphs = color
        End Set
    End Property

    <Browsable(True)>
    Public Property ColorTitleGroupFields As Color
        Get
            Return _colorTitleGroupFields
        End Get
        Set(ByVal color As Color)
            _colorTitleGroupFields = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorTitleGroupTitle As Color
        Get
            Return _colorTitleGroupTitle
        End Get
        Set(ByVal color As Color)
            _colorTitleGroupTitle = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorTitleGroupEpigraph As Color
        Get
            Return _colorTitleGroupEpigraph
        End Get
        Set(ByVal color As Color)
            _colorTitleGroupEpigraph = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorTitleGroupInstructions As Color
        Get
            Return _colorTitleGroupInstructions
        End Get
        Set(ByVal color As Color)
            _colorTitleGroupInstructions = color
        End Set
    End Property

    <Browsable(True)>
    Public Property ColorGridLabels As Color
        Get
            Return _colorGridLabels
        End Get
        Set(ByVal color As Color)
            _colorGridLabels = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorGridLines As Color
        Get
            Return _colorGridLines
        End Get
        Set(ByVal color As Color)
            _colorGridLines = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorGraphLines As Color
        Get
            Return _colorGraphLines
        End Get
        Set(ByVal color As Color)
            _colorGraphLines = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorNumberLines As Color
        Get
            Return _colorNumberLines
        End Get
        Set(ByVal color As Color)
            _colorNumberLines = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorNumberLineLabels As Color
        Get
            Return _colorNumberLineLabels
        End Get
        Set(ByVal color As Color)
            _colorNumberLineLabels = color
        End Set
    End Property
    <Browsable(True)>
    Public Property ColorHeaderFooter As Color
        Get
            Return _colorHeaderFooter
        End Get
        Set(ByVal color As Color)
            _colorHeaderFooter = color
        End Set
    End Property


    ''' <summary>
    ''' Passes this object and the tag "DefaultColors" to XmlUtilities and returns the writer that
    ''' call gives back, so a caller should go on with the returned writer rather than the one it
    ''' passed in. A Nothing writer is returned as Nothing and nothing is written.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlTextWriter) As XmlTextWriter
        If myWriter IsNot Nothing Then
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "DefaultColors")
        End If
        Return myWriter
    End Function
    ''' <summary>
    ''' Uses the same "DefaultColors" tag as WriteProperties, so reading looks where writing wrote.
    ''' A Nothing iterator is ignored, which leaves every color at its current value; for a new
    ''' instance that means the defaults above.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "DefaultColors")
        End If
    End Sub
End Class
