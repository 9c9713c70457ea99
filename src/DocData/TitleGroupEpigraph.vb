Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Globalization
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.My.Resources
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' Represents the class used to save the document type properties for the 
''' Epigraph element.
''' </summary>
''' <remarks>
''' <para>This element is dependent on the <seealso cref="FontTitleGroupEpigraph">font</seealso> and 
''' <seealso cref="ColorTitleGroupEpigraph">color</seealso> setting in the <seealso cref="FormWorkspace">main 
''' application form's</seealso> default document settings property.
''' </para>
''' </remarks>
Public Class TitleGroupEpigraph
    Implements ICloneable

#Region " Constructors "
    ''' <summary>
    ''' Initializes a new instance of the <see cref="TitleGroupEpigraph"></see> class.
    ''' </summary>
    ''' <remarks>Default font is set to size 12 with regular style (no bold, underline, etc.). 
    ''' Default color is set to black. Default text is set to "You have brains in your head. You have 
    ''' feet in your shoes. You can steer yourself any direction you choose. - Dr. Seuss, "Oh, the 
    ''' Places You'll Go!""</remarks>
    Public Sub New()
        ' The settings font is cloned so this instance holds its own Font object, apart from the
        ' one kept in application settings.
        Dim f As Font = FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupEpigraph.Clone
        ' This goes through the MyFont property rather than the field so that EditMyFont is filled
        ' in from the new font at the same time.
        MyFont = f
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupEpigraph
    End Sub
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' 15 hundredths of an inch is 0.15 inch below the epigraph.
    ''' </summary>
    Private _bottomPadding As Integer = 15
    ''' <summary>
    ''' Gets or sets the amount of padding below the epigraph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm).
    ''' </summary>
    ''' <value>An <seealso cref="System.Int32">integer</seealso> value. Valid range is 0 to 100.</value>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)>
    Public Property BottomPadding() As Integer
        Get
            Return _bottomPadding
        End Get
        Set(value As Integer)
            ' Any value is stored as given. The 0 to 100 range comes from the PropertyValidator
            ' attribute that the property grid applies.
            _bottomPadding = value
        End Set
    End Property

    Private _myColor As Color = Color.Black
    ''' <summary>
    ''' Gets or sets the font color.
    ''' </summary>
    ''' <value>A <seealso cref="System.Drawing.Color">Color</seealso> object. Default value is Black (set by User settings).</value>
    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(UITypeEditor))>
    <ForceEditor()>
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(value As Color)
            _myColor = value
        End Set
    End Property

    Private _editMyFont As String = String.Empty
    ''' <summary>
    ''' Gets or sets the font text string.
    ''' </summary>
    ''' <value>A <seealso cref="System.String">String</seealso> value describing the font properties.</value>
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(value As String)
            ' This does nothing when the text is unchanged. That also stops the MyFont setter from
            ' re-parsing a description it has just built.
            If _editMyFont <> value Then
                ' If the typed text parses into a font, both the text and the font are taken.
                ' Otherwise the text reverts to a description of the current font, so the grid
                ' keeps showing the last usable font.
                Dim f As Font = FontUtilities.GetFontFromPropertyString(value)
                If f IsNot Nothing Then
                    _editMyFont = value
                    ' This writes the field, not MyFont, because the MyFont setter assigns
                    ' EditMyFont again and would rebuild the text the user typed.
                    _myFont = f
                    Return
                End If

                If _myFont IsNot Nothing Then
                    ' For Arial at 12 points, bold, this gives "Arial, 12, Bold". Combined styles
                    ' appear as "Bold, Italic" after the size.
                    _editMyFont = _myFont.Name & ", " & CStr(_myFont.Size) & ", " & _myFont.Style.ToString
                Else
                    _editMyFont = String.Empty
                End If
            End If
        End Set
    End Property
    Private _myFont As Font
    ''' <summary>
    ''' Gets or sets the font object. The default font is set by the User Settings default font for 
    ''' Epigraph Text.
    ''' </summary>
    ''' <value>A <seealso cref="System.Drawing.Font">Font</seealso> object. Default font is set by User Settings.</value>
    <Browsable(True)>
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            ' The description is written to the field directly, so the font kept is the same
            ' object as value and is not replaced by a font parsed from that text.
            _myFont = value
            If _myFont IsNot Nothing Then
                _editMyFont = _myFont.Name & ", " & CStr(_myFont.Size) & ", " & _myFont.Style.ToString
            Else
                ' With a Nothing font, the description ends up empty on either path of the
                ' EditMyFont setter.
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    Private _myText As String = "You have brains in your head. You have feet in your shoes. You can steer yourself any direction you choose. - Dr. Seuss, ""Oh, the Places You'll Go!"""
    ''' <summary>
    ''' Gets or sets the text for the epigraph.
    ''' </summary>
    ''' <value>A <seealso cref="System.String">String</seealso> value. Maximum length is 1000 characters.</value>
    <Browsable(True)>
    Public Property MyText() As String
        Get
            Return _myText
        End Get
        Set(ByVal value As String)
            ' Nothing is ignored and the previous text is kept.
            If value Is Nothing Then
                Return
            End If
            ' Text longer than 1000 characters is cut rather than rejected. A 1200-character paste
            ' keeps its first 1000 characters.
            If value.Length > 1000 Then
                _myText = value.Substring(0, 1000)
            Else
                _myText = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The epigraph is shown by default. Instructions start hidden.
    ''' </summary>
    Private _visible As Boolean = True
    ''' <summary>
    ''' Gets or sets the visibility of the epigraph.
    ''' </summary>
    ''' <value>A <see cref="System.Boolean" /> value. Default value is <b>True.</b></value>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Sets up the grid properties for the TitleGroupEpigraph object.
    ''' </summary>
    ''' <param name="propGrid">A <see cref="PropertyGrid"/> instance where the Element's properties are added.</param>
    ''' <param name="categoryEnum">A <see cref="PropertyEnumerator"/> instance indicating the top level category for these properties.</param>
    ''' <remarks>
    ''' <para>An instance of the <see cref="PropertyGrid"/> class is used to display the 
    ''' epigraph object's properties in the Properties window on <see cref="FormWorkspace"/>.
    ''' <seealso cref=" TitleGroupEpigraph.MyFont ">Font</seealso> and <seealso 
    ''' cref="TitleGroupEpigraph.MyColor">color</seealso> uses the default
    ''' value stored in application settings unless the user specifies otherwise.
    ''' </para>
    ''' </remarks>
    ' ReSharper disable UnusedVariable
    Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator)
        ' categoryEnum is passed straight to AppendSubCategory without a check. Only propGrid is
        ' guarded here.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If
        Dim catEnum As PropertyEnumerator = Nothing
        Dim enumeratorProperty As PropertyEnumerator = Nothing

        catEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Epigraph")

        'show visible checkbox
        enumeratorProperty = propGrid.AppendProperty(catEnum, 2, "Visible", Me, "Visible", "")
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        enumeratorProperty.Property.Value.Look = New PropertyCheckboxLook
        ' Every property in this subcategory carries the Refresh tag.
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "Determine whether the epigraph is displayed in the title group."

        'Set epigraph
        enumeratorProperty = propGrid.AppendProperty(catEnum, 13, "Epigraph", Me, "MyText", "")
        ' The edit-button feel allows typing and also shows the ellipsis button that the property
        ' comment describes.
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.ImageIndex = 0
        enumeratorProperty.Property.Comment = "Set the epigraph text. Maximum length is 1000 characters. Press the ellipsis button to display the epigraph selector."

        'set font
        enumeratorProperty = propGrid.AppendProperty(catEnum, 18, "Font", Me, "EditMyFont", "")
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "The font used to display the epigraph. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        'set color
        enumeratorProperty = propGrid.AppendProperty(catEnum, 1, "Color", Me, "MyColor", "")
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "Specify the color used to display the epigraph. Press the ellipsis button to display the color selection dialog."

        'set padding
        enumeratorProperty = propGrid.AppendProperty(catEnum, 5, "Bottom Padding", Me, "BottomPadding", "")
        ' This is an up-down spinner. Its limits come from the 0 to 100 validator on
        ' BottomPadding.
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "Set the padding below the epigraph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."
    End Sub
    ' ReSharper restore UnusedVariable

#Region " ICloneable implementation"
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy is shallow, so the copy and the original share one Font object. Neither should
        ' dispose that font while the other still uses it. Colour, text and numbers are values or
        ' immutable strings, so they are not shared state.
        Return Me.MemberwiseClone()
    End Function

#End Region
End Class

#Region "TitleGroupInstructions"
''' <summary>
''' Represents the class used to store the epigraph type properties for the 
''' TitleGroup Structure element.
''' </summary>
''' <remarks>
''' <para>This element depends on the <seealso cref="FontTitleGroupInstructions">font</seealso> and <seealso 
''' cref="ColorTitleGroupInstructions">color</seealso> settings in the <seealso cref="FormWorkspace">main 
''' app form's </seealso>default document settings property.
''' </para>
''' </remarks>
Public Class TitleGroupInstructions
    Implements ICloneable

#Region " Constructors "
    ''' <summary>
    ''' Initializes a new instance of the <seealso cref="TitleGroupInstructions">TitleGroupInstructions</seealso> class.
    ''' </summary>
    ''' <remarks>Default font is set to size 12 with regular style (no bold, underline, etc.). 
    ''' Default color is set to black. Default text is set to Complete all the activities.</remarks>
    Public Sub New()
        ' The settings font is cloned so this instance holds its own Font object.
        Dim f As Font = FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupInstructions.Clone
        ' Assigning through MyFont keeps EditMyFont in step with the font.
        MyFont = f
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupInstructions
    End Sub
#End Region

#Region " Public Properties "

    Private _myColor As Color = Color.Black
    ''' <summary>
    ''' Gets or sets the font color.
    ''' </summary>
    ''' <value>A <seealso cref="System.Drawing.Color">Color</seealso> object. Default value is Black (or set in Initialization File. Default font uses Initialization File settings.</value>
    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(UITypeEditor))>
    <ForceEditor()>
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(value As Color)
            _myColor = value
        End Set
    End Property

    Private _editMyFont As String = String.Empty
    ''' <summary>
    ''' Gets or sets the font text string.
    ''' </summary>
    ''' <value>A <seealso cref="System.String">String</seealso> value describing the font properties.</value>
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(value As String)
            ' An unchanged description returns early, so the MyFont setter does not trigger a
            ' second parse of its own text.
            If _editMyFont = value Then Return
            ' A string that parses replaces both the text and the font. Otherwise the text reverts
            ' to describe the current font.
            Dim f As Font = FontUtilities.GetFontFromPropertyString(value)
            If f IsNot Nothing Then
                _editMyFont = value
                ' This writes the field directly, because the MyFont setter would call back into
                ' EditMyFont.
                _myFont = f
                Return
            End If

            If _myFont IsNot Nothing Then
                _editMyFont = _myFont.Name & ", " & CStr(_myFont.Size) & ", " & _myFont.Style.ToString
            Else
                _editMyFont = String.Empty
            End If
        End Set
    End Property
    Private _myFont As Font
    ''' <summary>
    ''' Gets or sets the font object. The default font is set by the User Settings default font for 
    ''' the instructional text.
    ''' </summary>
    ''' <value>A <seealso cref="System.Drawing.Font">Font</seealso> object. Default font is set in in Initialization File.</value>
    <Browsable(True)>
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
            If _myFont IsNot Nothing Then
                ' CStr has already turned Size into text before String.Format runs. The invariant
                ' culture therefore governs only the separators, and the result matches the
                ' epigraph's "Name, Size, Style" form.
                EditMyFont = String.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}", _myFont.Name, CStr(_myFont.Size), _myFont.Style)
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    Private _myText As String = "Complete all the activities."
    ''' <summary>
    ''' Gets or sets the text for the instructional steps from the activity title.
    ''' </summary>
    ''' <value>A <seealso cref="System.String">String</seealso> value. Maximum length is 1000 characters.</value>
    <Browsable(True)>
    Public Property MyText() As String
        Get
            Return _myText
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                Return
            End If
            ' Text over 1000 characters is truncated to its first 1000 characters.
            If value.Length > 1000 Then
                _myText = value.Substring(0, 1000)
            Else
                _myText = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Instructions are hidden by default, unlike the epigraph.
    ''' </summary>
    Private _visible As Boolean
    ''' <summary>
    ''' Gets or sets the visibility for the Instructions text.
    ''' </summary>
    ''' <value>A <see cref="System.Boolean" /> value.</value>
    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sets up the grid properties for the TitleGroupInstructions object.
    ''' </summary>
    ''' <param name="propGrid">A <see cref="PropertyGrid"/> instance where the Element's properties are added.</param>
    ''' <param name="categoryEnum">A <see cref="PropertyEnumerator"/> instance indicating the top level category for these properties.</param>
    ''' <remarks>
    ''' <para>An instance of the <see cref="PropertyGrid"/> class is used to display the 
    ''' Instructions object's properties in the Properties window on <see cref="FormWorkspace"/>.
    ''' <seealso cref=" TitleGroupInstructions.MyFont ">Font</seealso> and <seealso 
    ''' cref="TitleGroupInstructions.MyColor">color</seealso> uses the default
    ''' value stored in application settings unless the user specifies otherwise.
    ''' </para>
    ''' </remarks>
    ' ReSharper disable UnusedVariable
    Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If
        Dim catEnum As PropertyEnumerator = Nothing
        Dim enumeratorProperty As PropertyEnumerator = Nothing

        catEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Instructions")

        'show visible checkbox
        enumeratorProperty = propGrid.AppendProperty(catEnum, 2, "Visible", Me, "Visible", "")
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        enumeratorProperty.Property.Value.Look = New PropertyCheckboxLook
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "Determine whether the instructions are visible."

        'Set instructions
        enumeratorProperty = propGrid.AppendProperty(catEnum, 1, "Instructions", Me, "MyText", "")
        ' The multiline edit with a height multiplier of 4 gives the instructions a row four lines
        ' tall in the grid.
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
        enumeratorProperty.Property.HeightMultiplier = 4
        enumeratorProperty.Property.Look = New PropertyMultilineEditLook
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "Set the text for the instructions. Maximum length is 1000 characters."

        'set font
        enumeratorProperty = propGrid.AppendProperty(catEnum, 7, "Font", Me, "EditMyFont", "")
        enumeratorProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "The font used to display the instructions. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
        'set color
        enumeratorProperty = propGrid.AppendProperty(catEnum, 1, "Color", Me, "MyColor", "")
        enumeratorProperty.Property.Tag = PropertyTagEnumeration.Refresh
        enumeratorProperty.Property.Comment = "The color used to display the instructions. Press the ellipsis button to display the color selection dialog."
    End Sub
    ' ReSharper restore UnusedVariable

    ''' <seealso cref="ICloneable.Clone">ICloneable Clone</seealso>
#Region " ICloneable Clone "
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy is shallow and shares the original's Font object.
        Return Me.MemberwiseClone()
    End Function

#End Region
End Class
#End Region
End Namespace
