' Aggregates a title group's settings: its own bottom padding plus six component objects for
' fields, title, lines, picture, epigraph and instructions. GetProperties creates the root "Title
' Group Options" category and has each component append its sub-category beneath it.
' WriteProperties and ReadProperties pass this object and each component to XmlUtilities under a
' dotted name beginning with "TitleGroup", so the names used for writing and reading must stay
' identical. Clone copies this object and then replaces each component with that component's own
' clone, so the copy shares no component instance with the source.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations


Namespace DocData
Public Class TitleGroupProperties
    Implements ICloneable

#Region " Title Group Settings "
    ''' <summary>
    ''' Padding below the whole title group, separate from the paddings held by Fields and Title.
    ''' </summary>
    Dim _bottomPadding As Integer = 5
    ''' <summary>
    ''' Each component is created by its own constructor when this object is constructed. At that
    ''' point, for example, the fields and the title pick up the application's default fonts and
    ''' colors.
    ''' </summary>
    Dim _fields As New TitleGroupFields()
    Dim _title As New TitleGroupTitle()
    Dim _lines As New TitleGroupLines()
    Dim _picture As New TitleGroupPicture()
    Dim _epigraph As New TitleGroupEpigraph()
    Dim _instructions As New TitleGroupInstructions()

    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 400)>
    Public Property BottomPadding() As Integer
        Get
            Return _bottomPadding
        End Get
        Set(ByVal value As Integer)
            _bottomPadding = value
        End Set
    End Property

    Public Property Fields() As TitleGroupFields
        Get
            Return _fields
        End Get
        Set(value As TitleGroupFields)
            ' Setters replace the component reference outright; Clone relies on this to put copies
            ' in place.
            _fields = value
        End Set
    End Property


    Public Property Title() As TitleGroupTitle
        Get
            Return _title
        End Get
        Set(ByVal value As TitleGroupTitle)
            _title = value
        End Set
    End Property

    Public Property Lines() As TitleGroupLines
        Get
            Return _lines
        End Get
        Set(ByVal value As TitleGroupLines)
            _lines = value
        End Set
    End Property

    Public Property Picture() As TitleGroupPicture
        Get
            Return _picture
        End Get
        Set(ByVal value As TitleGroupPicture)
            _picture = value
        End Set
    End Property

    Public Property Epigraph() As TitleGroupEpigraph
        Get
            Return _epigraph
        End Get
        Set(ByVal value As TitleGroupEpigraph)
            _epigraph = value
        End Set
    End Property

    Public Property Instructions() As TitleGroupInstructions
        Get
            Return _instructions
        End Get
        Set(ByVal value As TitleGroupInstructions)
            _instructions = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim theProp As PropertyEnumerator = Nothing
        Dim theCategory As PropertyEnumerator = Nothing

        theCategory = propGrid.AppendRootCategory(1, "Title Group Options")
        ' The root category gets the Category tag, while the property rows beneath it get Refresh.
        theCategory.Property.Tag = PropertyTagEnumeration.Category

        'bottom padding
        theProp = propGrid.AppendProperty(theCategory, 5, "Bottom Padding", Me, "BottomPadding", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the padding below the title group in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."


        ' Components append their sub-categories beneath the root in this order.
        Picture.GetProperties(propGrid, theCategory)
        Title.GetProperties(propGrid, theCategory)
        Fields.GetProperties(propGrid, theCategory)
        Lines.GetProperties(propGrid, theCategory)
        Epigraph.GetProperties(propGrid, theCategory)
        Instructions.GetProperties(propGrid, theCategory)
    End Sub
#End Region

#Region " XML Reading and Writing "
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter

        ' A Nothing writer writes nothing and is returned as Nothing.
        If writer IsNot Nothing Then

            ' The group's own properties go under "TitleGroup". Each component follows under
            ' "TitleGroup." plus its name, in the same order ReadProperties uses.
            XmlUtilities.WriteProperties(writer, Me, "TitleGroup")

            XmlUtilities.WriteProperties(writer, Fields, "TitleGroup.Fields")
            XmlUtilities.WriteProperties(writer, Title, "TitleGroup.Title")
            XmlUtilities.WriteProperties(writer, Picture, "TitleGroup.Picture")
            XmlUtilities.WriteProperties(writer, Lines, "TitleGroup.Lines")
            XmlUtilities.WriteProperties(writer, Epigraph, "TitleGroup.Epigraph")
            XmlUtilities.WriteProperties(writer, Instructions, "TitleGroup.Instructions")

        End If

        Return writer

    End Function

    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean

        ' The iterator is not checked for Nothing here. Each section is read through XmlUtilities
        ' using the same names that WriteProperties writes.
        XmlUtilities.ReadProperties(myIterator, Me, "TitleGroup")
        XmlUtilities.ReadProperties(myIterator, Fields, "TitleGroup.Fields")
        XmlUtilities.ReadProperties(myIterator, Title, "TitleGroup.Title")
        XmlUtilities.ReadProperties(myIterator, Picture, "TitleGroup.Picture")
        XmlUtilities.ReadProperties(myIterator, Lines, "TitleGroup.Lines")
        XmlUtilities.ReadProperties(myIterator, Epigraph, "TitleGroup.Epigraph")
        XmlUtilities.ReadProperties(myIterator, Instructions, "TitleGroup.Instructions")

        ' The result is True whenever the reads above return without throwing.
        Return True

    End Function
#End Region

#Region " ICloneable "
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim tgp As TitleGroupProperties
        ' The memberwise copy still points at this object's components; the lines below replace
        ' each one with a clone.
        tgp = DirectCast(Me.MemberwiseClone(), TitleGroupProperties)
        tgp.Fields = DirectCast(Me.Fields.Clone(), TitleGroupFields)
        tgp.Title = DirectCast(Me.Title.Clone(), TitleGroupTitle)
        tgp.Lines = DirectCast(Me.Lines.Clone(), TitleGroupLines)
        tgp.Picture = DirectCast(Me.Picture.Clone(), TitleGroupPicture)
        tgp.Epigraph = DirectCast(Me.Epigraph.Clone(), TitleGroupEpigraph)
        tgp.Instructions = DirectCast(Me.Instructions.Clone(), TitleGroupInstructions)
        Return tgp
    End Function

#End Region


End Class

End Namespace
