' Holds the header, header line, header picture, numbering and document-level settings that a
' property grid edits and that are saved to and loaded from XML. MyDocumentProperties is the root:
' its WriteProperties and ReadProperties hand the same writer or iterator to the header, footer,
' background and numbering holders in a fixed order. The header passes it on to its Fields, Line
' and Picture parts, and each finds its own section by a name such as "Header.Line". The
' GetProperties methods add grid rows bound by property name to these live objects. Clone builds
' deep copies of nested holders and images, and Dispose passes from the header to its parts.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio6.XmlUtilities
Imports ZallaLor.MathResourceStudio6.ObjectUtilities

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Header settings plus three owned parts (fields, line, picture). The header creates, clones and
''' disposes these parts as a group.
''' </summary>
Public Class HeaderProperties

    Implements IDisposable
    Implements ICloneable

    ''' <summary>
    ''' Plain flags with no logic in this class; both start as False.
    ''' </summary>
    Private _hasFileTag As Boolean
    Private _hasVersionTag As Boolean

    ''' <summary>
    ''' The defaults fall inside the grid validator ranges declared below: StartPage 2 in 1..2,
    ''' CountFromPage 1 in 1..2000, Padding 5 in 0..100. The setters do not clamp, so values set in
    ''' code or read from XML are not checked against those ranges.
    ''' </summary>
    Private _visible As Boolean = True
    Private _startPage As Integer = 2
    Private _countFromPage As Integer = 1
    Private _padding As Integer = 5

    ''' <summary>
    ''' The parts are created with the header, so GetProperties, WriteProperties, ReadProperties and
    ''' Dispose can use them at once. Clone replaces them with copies.
    ''' </summary>
    Private _fields As New FieldProperties
    Private _line As New LineProperties
    Private _picture As New PictureProperties

    Public Property HasFileTag() As Boolean
        Get
            Return _hasFileTag
        End Get
        Set(ByVal value As Boolean)
            _hasFileTag = value
        End Set
    End Property

    Public Property HasVersionTag() As Boolean
        Get
            Return _hasVersionTag
        End Get
        Set(ByVal value As Boolean)
            _hasVersionTag = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
     <PropertyValueDisplayedAs("", "Default")> _
     Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    ''' <summary>
    ''' The validator limits values entered in the grid to 1 or 2. The setter accepts any integer.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 2)> _
    Public Property StartPage() As Integer
        Get
            Return _startPage
        End Get
        Set(ByVal value As Integer)
            _startPage = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 2000)> _
    Public Property CountFromPage() As Integer
        Get
            Return _countFromPage
        End Get
        Set(ByVal value As Integer)
            _countFromPage = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
    Public Property Padding() As Integer
        Get
            Return _padding
        End Get
        Set(ByVal value As Integer)
            _padding = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a new part does not dispose the old one, so whoever replaces it must release it.
    ''' </summary>
    Public Property Fields() As FieldProperties
        Get
            Return _fields
        End Get
        Set(ByVal value As FieldProperties)
            _fields = value
        End Set
    End Property

    Public Property Line() As LineProperties
        Get
            Return _line
        End Get
        Set(ByVal value As LineProperties)
            _line = value
        End Set
    End Property

    Public Property Picture() As PictureProperties
        Get
            Return _picture
        End Get
        Set(ByVal value As PictureProperties)
            _picture = value
        End Set
    End Property


    ''' <summary>
    ''' Fills the grid with a General category, then whatever Fields appends, then Line and Picture
    ''' categories, in that order. Each row names the object it edits and the exact property name as
    ''' a string, so renaming a property here or in a part breaks its row. The Line and Picture rows
    ''' repeat LineProperties.GetProperties and PictureProperties.GetProperties instead of calling
    ''' them, so any text or setting change must be made in both places.
    ''' </summary>
    Public Sub GetProperties( _
                             ByVal propGrid As PropertyGrid _
                            )

        ' Checked first so no category is appended to a missing grid.
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim generalProperty As PropertyEnumerator = Nothing
        Dim category As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        'default behaviour : append to the tree view root and display category node
        category = propGrid.AppendRootCategory(1, "General")
        category.Property.Tag = PropertyTagEnumeration.Category

        ' Bound to Me and "Visible", so toggling the checkbox writes straight into this header
        ' instance.
        generalProperty = propGrid.AppendProperty(category, 2, "Visible", Me, "Visible", "")
        generalProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        generalProperty.Property.Value.Look = New PropertyCheckboxLook()
        generalProperty.Property.Tag = PropertyTagEnumeration.Refresh
        generalProperty.Property.Comment = "Determines whether the header is visible."


        ' The spinner edits StartPage directly; the range 1..2 comes from the PropertyValidator
        ' attribute on that property.
        generalProperty = propGrid.AppendProperty(category, 4, "Starting Page", Me, "StartPage", "")
        generalProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        generalProperty.Property.Tag = PropertyTagEnumeration.Refresh
        generalProperty.Property.Comment = "Sets the starting page for the header. Range 1 to 2."

        generalProperty = propGrid.AppendProperty(category, 4, "Page Count From", Me, "CountFromPage", "")
        generalProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        generalProperty.Property.Tag = PropertyTagEnumeration.Refresh
        generalProperty.Property.Comment = "Sets the page number to start the page count from. Useful when combining documents into a single package."

        generalProperty = propGrid.AppendProperty(category, 4, "Padding", Me, "Padding", "")
        generalProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        generalProperty.Property.Tag = PropertyTagEnumeration.Refresh
        generalProperty.Property.Comment = "Sets the padding between the header and the document items in hundredths of an inch. Range 0 to 100."


        ' Called between General and Line, so the rows Fields appends fall between those
        ' categories.
        Fields.GetProperties(propGrid)

        category = propGrid.AppendRootCategory(1, "Line")
        category.Property.Tag = PropertyTagEnumeration.Category

        ' These rows target the Line part, not Me, so edits change the LineProperties instance
        ' that WriteProperties later saves.
        p = propGrid.AppendProperty(category, 2, "Visible", Line, "Visible", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines whether a line is visible below the header."

        ' No Feel is assigned to this row. LineColor carries an Editor attribute with ForceEditor
        ' for the color dialog.
        p = propGrid.AppendProperty(category, 1, "Color", Line, "LineColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Specifies the color used to display the line. Press the ellipsis button to display the color selection dialog."

        p = propGrid.AppendProperty(category, 4, "Width", Line, "LineWidth", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Sets the width of the line in 100ths of an inch. Valid range is 1 to 10."

        p = propGrid.AppendProperty(category, 4, "Padding", Line, "LinePadding", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Sets padding between the line and the rest of the header in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 50."

        category = propGrid.AppendRootCategory(1, "Picture")
        category.Property.Tag = PropertyTagEnumeration.Category


        ' Picture rows bind to the Picture part. The grid edits the name string MyPicture, not the
        ' Image itself.
        p = propGrid.AppendProperty(category, 2, "Visible", Picture, "PictureVisible", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines whether the picture is displayed in the header."

        p = propGrid.AppendProperty(category, 12, "Picture", Picture, "MyPicture", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        ' Uses the list feel for the AlignmentEnumeration value.
        p = propGrid.AppendProperty(category, 1, "Alignment", Picture, "PictureAlign", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Specifies the alignment of the picture in the header."
        p.Property.Tag = PropertyTagEnumeration.Refresh


        p = propGrid.AppendProperty(category, 4, "Size Adjustment", Picture, "FrameHeight", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."


    End Sub


    ''' <summary>
    ''' Writes a Header element holding this object's own scalar properties and closes it. It then
    ''' writes the Fields, Line and Picture sections after it as siblings rather than children. A
    ''' null writer writes nothing and returns Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        '' write wrapper element
        If writer Is Nothing = False Then ' Begin primary IF *************************************************************

            ' The generic writer gets an empty prefix here because this method already opened the
            ' wrapper. ReadProperties later asks for the same section by the name "Header".
            writer.WriteStartElement("Header", "http://www.zallalor.com")

            '' call generic write utility method
            writer = XmlUtilities.WriteProperties(writer, Me, String.Empty)

            '' close our wrapper element
            writer.WriteEndElement()

            ' Written after WriteEndElement, so these sections sit beside Header, each named by
            ' its dotted prefix. The part readers search for exactly these prefixes.
            writer = Fields.WriteProperties(writer, "Header.Fields")
            writer = Line.WriteProperties(writer, "Header.Line")
            writer = Picture.WriteProperties(writer, "Header.Picture")

        End If ' End primary IF    ***************************************************************************************

        Return writer
    End Function


    ''' <summary>
    ''' Each reader gets its own Clone of the iterator, so one read moving its position does not
    ''' change where the next one starts. It returns True on every path that completes. It is
    ''' Friend, so only code in this assembly calls it.
    ''' </summary>
    Friend Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean

        '' read all properties from our wrapper element
        XmlUtilities.ReadProperties(myIterator.Clone, Me, "Header")

        ' The prefixes must match the ones WriteProperties uses, or the section is not found.
        Fields.ReadProperties(myIterator.Clone(), "Header.Fields")

        Line.ReadProperties(myIterator.Clone(), "Header.Line")

        Picture.ReadProperties(myIterator.Clone(), "Header.Picture")


        Return True

    End Function


    ' FRAMEWORK CODE

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the three parts only on the first call. Later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If _fields IsNot Nothing Then
                    _fields.Dispose()
                End If
                If _line IsNot Nothing Then
                    _line.Dispose()
                End If
                If _picture IsNot Nothing Then
                    _picture.Dispose()
                End If
            End If

        End If
        ' Set even when disposing is False, so a later Dispose(True) will not release the parts.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' The finalizer is suppressed once the managed parts have been released.
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    ' ICloneable
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the flags and numbers but shares the part references. Each part
        ' is then replaced with its own clone. For example, after copy = CType(h.Clone,
        ' HeaderProperties), setting copy.Line.LineWidth = 5 leaves h.Line.LineWidth unchanged.
        Dim newdoc As HeaderProperties = CType(Me.MemberwiseClone, HeaderProperties)
        newdoc.Fields = CType(Me.Fields.Clone, FieldProperties)
        newdoc.Line = CType(Me.Line.Clone, LineProperties)
        newdoc.Picture = CType(Me.Picture.Clone, PictureProperties)

        Return newdoc
    End Function

End Class


''' <summary>
''' Settings for the rule drawn below the header. It is edited in the grid either through its own
''' GetProperties or through HeaderProperties.GetProperties.
''' </summary>
Public Class LineProperties

    Implements IDisposable
    Implements ICloneable

    ''' <summary>
    ''' Defaults: visible, black, width 1 (grid range 1..10) and padding 2 (grid range 1..50), in
    ''' hundredths of an inch according to the grid texts.
    ''' </summary>
    Private _visible As Boolean = True

    Private _lineColor As Color = Color.Black

    Private _lineWidth As Integer = 1
    Private _linePadding As Integer = 2

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("", "Default")> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    ''' <summary>
    ''' The Editor and ForceEditor attributes give the grid its color dialog for this row, which is
    ''' why GetProperties assigns no Feel here.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    <ForceEditor()> _
     Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)> _
     Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal value As Integer)
            _lineWidth = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)> _
        Public Property LinePadding() As Integer
        Get
            Return _linePadding
        End Get
        Set(ByVal value As Integer)
            _linePadding = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a standalone Line category bound to Me. It has the same rows and texts as the Line
    ''' block in HeaderProperties.GetProperties.
    ''' </summary>
    Public Sub GetProperties( _
           ByVal propGrid As PropertyGrid _
           )

        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        category = propGrid.AppendRootCategory(1, "Line")
        category.Property.Tag = PropertyTagEnumeration.Category

        p = propGrid.AppendProperty(category, 2, "Visible", Me, "Visible", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines whether a line is visible below the header."

        p = propGrid.AppendProperty(category, 1, "Color", Me, "LineColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Specifies the color used to display the line. Press the ellipsis button to display the color selection dialog."

        p = propGrid.AppendProperty(category, 4, "Width", Me, "LineWidth", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Sets the width of the line in 100ths of an inch. Valid range is 1 to 10."

        p = propGrid.AppendProperty(category, 4, "Padding", Me, "LinePadding", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Sets padding between the line and the rest of the header in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 50."


    End Sub

    ''' <summary>
    ''' The prefix, such as "Header.Line", names the section the generic writer produces.
    ''' ReadProperties must be given the same prefix. A null writer is returned unchanged.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlTextWriter, ByVal prefix As String) As XmlTextWriter

        If (myWriter IsNot Nothing) Then ' Begin primary IF *************************************************************

            myWriter = XmlUtilities.WriteProperties(myWriter, Me, prefix)

        End If ' End primary IF    ***************************************************************************************

        Return myWriter

    End Function

    ''' <summary>
    ''' Parses the section by hand instead of through XmlUtilities.ReadProperties. It finds the
    ''' first descendant element named by prefix, then reads a name and a value from attributes of
    ''' each child element. If the section is missing it returns True and keeps the current values.
    ''' Unknown names are skipped. A value that cannot convert makes CType throw, which stops the
    ''' read.
    ''' </summary>
    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator, ByVal prefix As String) As Boolean


        Dim myProperty As String = String.Empty
        Dim myPropValue As String = String.Empty

        '' refresh properties with values from XML
        Dim tagItr As XPathNodeIterator = myIterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", False)

        ' There are all our first level children
        If Not tagItr.MoveNext() Then
            ' A document without this section leaves every line setting as it was.
            Return True
        End If
        ' The settings are the element children of the section node. Text and other node types are
        ' skipped.
        tagItr = tagItr.Current.SelectChildren(Xml.XPath.XPathNodeType.Element) ' Nodes Of Interest (NOIs)

        If tagItr.Count > 0 Then
            While tagItr.MoveNext

                ' extract the property name from the attribute of this node
                tagItr.Current.MoveToFirstAttribute()
                ' The property name is taken from the first attribute of the child element.
                myProperty = tagItr.Current.Value

                ' extract the property value from the innerText of this node
                tagItr.Current.MoveToNextAttribute()
                tagItr.Current.MoveToNextAttribute()

                myPropValue = tagItr.Current.Value

                ' Matching is case-insensitive, so "LineWidth", "linewidth" and "LINEWIDTH" all
                ' set LineWidth. For example, a value of "3" becomes LineWidth = 3.
                Select Case myProperty.ToLowerInvariant
                    Case "visible"
                        Visible = CType(myPropValue, Boolean)

                    Case "linewidth"
                        LineWidth = CType(myPropValue, Integer)

                    Case "linepadding"
                        LinePadding = CType(myPropValue, Integer)

                    ' Both names go through GetColorFromXmlString, so sections written under
                    ' either name still load a color.
                    Case "mycolor", "linecolor" ' "MyColor" is for backwards compatibility
                        LineColor = GetColorFromXmlString(myPropValue)
                End Select

                ' Returns the navigator from the attribute to its element before the next MoveNext
                ' continues through the sibling elements.
                tagItr.Current.MoveToParent()

            End While

        End If

        Return True

    End Function


    ' FRAMEWORK CODE

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' This class owns no disposable fields, so only the flag changes.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    ' ICloneable
    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is enough because every field is a value type (Boolean, Color, Integer),
        ' so the copy shares nothing with the original.
        Return Me.MemberwiseClone
    End Function

End Class

''' <summary>
''' Picture shown in the header. It owns its Image, disposes it, and copies it when cloned.
''' </summary>
Public Class PictureProperties

    Implements IDisposable
    Implements ICloneable

    ''' <summary>
    ''' Defaults to False, and ReadProperties sets it back to False before loading.
    ''' </summary>
    Private _pictureVisible As Boolean

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("", "Default")> _
    Public Property PictureVisible() As Boolean
        Get
            Return _pictureVisible
        End Get
        Set(ByVal value As Boolean)
            _pictureVisible = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to Center, and the grid offers the enumeration as a list.
    ''' </summary>
    Private _alignment As AlignmentEnumeration = AlignmentEnumeration.Center

    <System.ComponentModel.Browsable(True)> _
    Public Property PictureAlign() As AlignmentEnumeration
        Get
            Return _alignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _alignment = value
        End Set
    End Property

    ''' <summary>
    ''' The image belongs to this instance. Dispose and ReadProperties dispose it, so an image
    ''' shared with another object would be freed under it.
    ''' </summary>
    Private _image As Image

    <System.ComponentModel.Browsable(True)> _
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
        End Set
    End Property

    ''' <summary>
    ''' Display name edited in the grid through the edit button. The constructor sets it to "Default
    ''' Picture".
    ''' </summary>
    Private _myPicture As String = String.Empty

    <System.ComponentModel.Browsable(True)> _
    Public Property MyPicture() As String
        Get
            Return _myPicture
        End Get
        Set(ByVal value As String)
            _myPicture = value
        End Set
    End Property


    ''' <summary>
    ''' Default height adjustment of 48, in hundredths of an inch according to the grid text.
    ''' </summary>
    Private _frameHeight As Integer = 48

    <System.ComponentModel.Browsable(True)> _
    Public Property FrameHeight() As Integer
        Get
            Return _frameHeight
        End Get
        Set(ByVal value As Integer)
            _frameHeight = value
        End Set
    End Property


    ''' <summary>
    ''' Builds a standalone Picture category bound to Me. It has the same rows and texts as the
    ''' Picture block in HeaderProperties.GetProperties.
    ''' </summary>
    Public Sub GetProperties( _
                    ByVal propGrid As PropertyGrid _
                    )

        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        category = propGrid.AppendRootCategory(1, "Picture")
        category.Property.Tag = PropertyTagEnumeration.Category


        p = propGrid.AppendProperty(category, 2, "Visible", Me, "PictureVisible", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines whether the picture is displayed in the header."

        p = propGrid.AppendProperty(category, 12, "Picture", Me, "MyPicture", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        p = propGrid.AppendProperty(category, 1, "Alignment", Me, "PictureAlign", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Specifies the alignment of the picture in the header."
        p.Property.Tag = PropertyTagEnumeration.Refresh


        p = propGrid.AppendProperty(category, 4, "Size Adjustment", Me, "FrameHeight", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."

    End Sub

    ''' <summary>
    ''' The Image property has no initializer, so it is Nothing when the constructor body runs. The
    ''' instance therefore takes its own image of the Coloring1 resource and names it "Default
    ''' Picture".
    ''' </summary>
    Public Sub New()
        If Image Is Nothing Then
            Image = ImageUtilities.GetClonedImage(My.Resources.Coloring1)
            MyPicture = "Default Picture"
        End If

    End Sub

    ''' <summary>
    ''' Delegates to the generic writer under the given prefix, such as "Header.Picture". A null
    ''' writer is returned unchanged.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlTextWriter, ByVal prefix As String) As XmlTextWriter

        If (myWriter IsNot Nothing) Then ' Begin primary IF *************************************************************

            myWriter = XmlUtilities.WriteProperties(myWriter, Me, prefix)

        End If ' End primary IF    ***************************************************************************************

        Return myWriter

    End Function

    ''' <summary>
    ''' Before reading, resets to a hidden DefaultPicture image, so any setting missing from the XML
    ''' keeps that reset value rather than the previous state. The generic reader then overwrites
    ''' whatever the section contains. It returns True.
    ''' </summary>
    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator, ByVal prefix As String) As Boolean

        If _image IsNot Nothing Then
            ' The old image is released before its reference is replaced, so its drawing resources
            ' are not left waiting for collection.
            _image.Dispose()
        End If
        Image = ImageUtilities.GetClonedImage(My.Resources.DefaultPicture)

        ' Set default to hide the current image
        PictureVisible = False

        XmlUtilities.ReadProperties(myIterator, Me, prefix)

        Return True

    End Function

    ' ICloneable

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Because Dispose frees _image, a shared image would leave the other copy holding a
        ' disposed picture. Giving the copy its own image keeps each Dispose independent.
        Dim newDoc As PictureProperties = CType(Me.MemberwiseClone(), PictureProperties)

        'We must clone all objects dervied from image because they can be altered without
        'having their references copied
        If Not Me.Image Is Nothing Then
            newDoc.Image = ImageUtilities.GetClonedImage(Me.Image)
        End If
        Return newDoc
    End Function

    ' FRAMEWORK CODE

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Releases the image only on the first explicit dispose call.
        If Not Me.disposedValue Then
            If disposing Then
                If _image IsNot Nothing Then
                    _image.Dispose()
                    ' Cleared so a later ReadProperties sees Nothing and does not dispose the same
                    ' image twice.
                    _image = Nothing
                End If
            End If

        End If
        Me.disposedValue = True
    End Sub

#End Region

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

'Holds all of the properties of our document

Public Class MyDocumentProperties
    Implements ICloneable

    ''' <summary>
    ''' Document-wide color, defaulting to red. The generic writer and reader handle it under the
    ''' "General" section.
    ''' </summary>
    Private _myKeyColor As Color = Color.Red

    <System.ComponentModel.Browsable(True)> _
    Public Property MyKeyColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal value As Color)
            _myKeyColor = value
        End Set
    End Property

    ''' <summary>
    ''' The nested holders are created with the document, so WriteProperties and ReadProperties can
    ''' call them without creating them first.
    ''' </summary>
    Private _numbering As New NumberingProperties

    Public Property Numbering() As NumberingProperties
        Get
            Return _numbering
        End Get
        Set(ByVal value As NumberingProperties)
            _numbering = value
        End Set
    End Property

    Private _myHeaderProperties As New HeaderProperties

    Public Property MyHeaderProperties() As HeaderProperties
        Get
            Return _myHeaderProperties
        End Get
        Set(ByVal value As HeaderProperties)
            _myHeaderProperties = value
        End Set
    End Property

    Private _myFooterProperties As New FooterProperties

    Public Property MyFooterProperties() As FooterProperties
        Get
            Return _myFooterProperties
        End Get
        Set(ByVal value As FooterProperties)
            _myFooterProperties = value
        End Set
    End Property


    Private _myBackgroundProperties As New BackgroundProperties

    Public Property MyBackgroundProperties() As BackgroundProperties
        Get
            Return _myBackgroundProperties
        End Get
        Set(ByVal value As BackgroundProperties)
            _myBackgroundProperties = value
        End Set
    End Property

    ' Make our MyDocumentProperties object writable as xml   
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter

        '' call generic write utility method
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' Sections are written in the order General, Header (followed by its Fields, Line and
        ' Picture siblings), Footer, Background, Numbering. Each call hands back the writer, which
        ' is reassigned for the next one.
        writer = MyHeaderProperties.WriteProperties(writer)
        writer = MyFooterProperties.WriteProperties(writer)
        writer = MyBackgroundProperties.WriteProperties(writer)

        ' Numbering comes last. It returns the writer it received, so the chain still passes on
        ' the same writer.
        writer = Numbering.WriteProperties(writer)

        Return writer

    End Function

    ' Make our MyDocumentProperties object readable as xml   
    Public Sub ReadProperties(ByVal myIterator As XPathNodeIterator)

        ' A null iterator leaves every setting unchanged.
        If (myIterator IsNot Nothing) Then ' Begin primary IF *************************************************************

            '' read all properties from our wrapper element
            XmlUtilities.ReadProperties(myIterator, Me, "General")
            ' The same iterator goes to each holder. The header makes its own clones for its parts
            ' before reading.
            MyHeaderProperties.ReadProperties(myIterator)
            MyFooterProperties.ReadProperties(myIterator)
            MyBackgroundProperties.ReadProperties(myIterator)


            ' Numbering reads its own "Numbering" section through the generic reader.
            Numbering.ReadProperties(myIterator)

        End If ' End primary IF    ***************************************************************************************

    End Sub

    ' ICloneable
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies MyKeyColor by value. The four holders are then cloned so the copy
        ' can be edited without changing this document's header, footer, background or numbering.
        Dim newdoc As MyDocumentProperties = CType(Me.MemberwiseClone, MyDocumentProperties)
        newdoc.MyHeaderProperties = CType(Me.MyHeaderProperties.Clone, HeaderProperties)
        newdoc.MyFooterProperties = CType(Me.MyFooterProperties.Clone, FooterProperties)
        newdoc.MyBackgroundProperties = CType(Me.MyBackgroundProperties.Clone, BackgroundProperties)
        newdoc.Numbering = CType(Me.Numbering.Clone, NumberingProperties)


        Return newdoc
    End Function

End Class

''' <summary>
''' Numbering settings saved in their own "Numbering" section.
''' </summary>
Public Class NumberingProperties

    Implements ICloneable

    ''' <summary>
    ''' Defaults: numbering by document, Period style, ordered by row.
    ''' </summary>
    Private _numberingSystem As NumberingSystemEnumeration = NumberingSystemEnumeration.Document
    Private _numberingStyle As NumberingStyle = NumberingStyle.Period
    Private _direction As NumberingDirectionEnumeration = NumberingDirectionEnumeration.ByRow


    <System.ComponentModel.Browsable(True)> _
    Public Property NumberingSystem() As NumberingSystemEnumeration
        Get
            Return _numberingSystem
        End Get
        Set(ByVal value As NumberingSystemEnumeration)
            _numberingSystem = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
     Public Property NumberingStyle() As NumberingStyle
        Get
            Return _numberingStyle
        End Get
        Set(ByVal value As NumberingStyle)
            _numberingStyle = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property Direction() As NumberingDirectionEnumeration
        Get
            Return _direction
        End Get
        Set(ByVal value As NumberingDirectionEnumeration)
            _direction = value
        End Set
    End Property

    ''' <summary>
    ''' Skips writing when the writer is Nothing. It returns the writer it received rather than the
    ''' generic writer's return value.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter

        '' call generic write utility method
        If writer Is Nothing = False Then
            XmlUtilities.WriteProperties(writer, Me, "Numbering")
        End If


        Return writer

    End Function


    ''' <summary>
    ''' Returns True once the generic reader returns. Settings missing from the section keep their
    ''' current values only if XmlUtilities.ReadProperties leaves them alone.
    ''' </summary>
    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean

        '' read all properties from our wrapper element
        XmlUtilities.ReadProperties(myIterator, Me, "Numbering")
        Return True

    End Function

    ' Cloning support

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy that copies the three setting fields as they are.
        Return Me.MemberwiseClone

    End Function

End Class
