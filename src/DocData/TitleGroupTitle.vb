' Holds a title group's title text together with its font, color, alignment and top and bottom
' padding, and adds them to a SmartPropertyGrid as a "Title" sub-category. The font is edited
' through the string EditMyFont, whose setter parses the text into _myFont. Assigning MyFont
' writes the matching text back through that setter, so the two stay paired. MyText is capped at
' 500 characters and ignores Nothing. The constructor takes its font and color from the
' application settings, and Clone is a shallow copy that shares the Font object.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace DocData
Public Class TitleGroupTitle
    Implements ICloneable

#Region " Title Settings "
    Dim _myText As String = "Math Challenge"
    ''' <summary>
    ''' Starts empty, so the first non-null font assigned in the constructor always differs from it
    ''' and is parsed.
    ''' </summary>
    Dim _editMyFont As String = String.Empty
    Dim _myFont As Font
    Dim _titleColor As Color = Color.Black
    Dim _topPadding As Integer = 5
    Dim _bottomPadding As Integer = 5
    Dim _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left


    ''' <summary>
    ''' Shallow copy: text, color, paddings and alignment are independent values, but the Font
    ''' reference is shared with the source.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function


    <Browsable(True)>
    Public Property MyText() As String
        Get
            Return _myText
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing is ignored and keeps the previous text.
            If value IsNot Nothing Then
                ' Longer text is cut to its first 500 characters. For example, a 620-character
                ' value keeps characters 0 to 499 and drops the last 120.
                If value.Length > 500 Then
                    _myText = value.Substring(0, 500)
                Else
                    _myText = value
                End If
            End If
        End Set
    End Property

    Public Overloads Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            ' Setting the same text again does nothing, so _myFont is not parsed again.
            If _editMyFont <> value Then

                ' A Nothing result means the text did not describe a usable font.
                Dim tempFont As Font = GetFontFromPropertyString(value)

                If tempFont IsNot Nothing Then
                    ' we succeeded, so save the string and the font
                    _editMyFont = value
                    _myFont = tempFont

                Else
                    ' revert back to last valid
                    If _myFont IsNot Nothing Then
                        ' Falls back to text rebuilt from the last valid font, in the same "name,
                        ' size, style" shape that MyFont produces.
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                    Else
                        _editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property

    <Browsable(True)>
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            ' Stored before EditMyFont runs, so a failed parse reverts the text to this font.
            _myFont = value
            If _myFont IsNot Nothing Then
                ' If this text differs from the current one, the setter parses it. On success it
                ' stores the parsed Font in place of the object passed in.
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    <Browsable(True), Editor(GetType(MathResourceStudio6.Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property TitleColor() As Color
        Get
            Return _titleColor
        End Get
        Set(ByVal value As Color)
            _titleColor = value
        End Set
    End Property

    ''' <summary>
    ''' The 0 to 100 validator applies in the grid; direct assignment stores any integer.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 100)>
    Public Property TopPadding() As Integer
        Get
            Return _topPadding
        End Get
        Set(ByVal value As Integer)
            _topPadding = value
        End Set
    End Property

    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 100)>
    Public Property BottomPadding() As Integer
        Get
            Return _bottomPadding
        End Get
        Set(ByVal value As Integer)
            _bottomPadding = value
        End Set
    End Property

    <Browsable(True)>
    Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If


        Dim theProp As PropertyEnumerator = Nothing
        Dim theSubcategory As PropertyEnumerator = Nothing

        'add sub category
        theSubcategory = propGrid.AppendSubCategory(categoryEnum, 1, "Title")

        'text
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Title", Me, "MyText", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
        ' A two-line row with a multiline look lets long or multi-line titles be edited in place.
        theProp.Property.HeightMultiplier = 2
        theProp.Property.Look = New PropertyMultilineEditLook
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the text for the title. Maximum length is 500 characters."

        'font
        theProp = propGrid.AppendProperty(theSubcategory, 17, "Font", Me, "EditMyFont", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "The font used to display the title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        'color
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Color", Me, "TitleColor", "")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Specify the color used to display the title. Press the ellipsis button to display the color selection dialog."

        'alignment
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Text Alignment", Me, "TextAlignment", "")
        theProp.Property.Value.ForeColor = Color.MidnightBlue
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Determine the alignment for the text."

        'top padding title
        theProp = propGrid.AppendProperty(theSubcategory, 5, "Top Padding", Me, "TopPadding", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the padding above the title in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

        'bottom padding title
        theProp = propGrid.AppendProperty(theSubcategory, 5, "Bottom Padding", Me, "BottomPadding", "")
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the padding below the title in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

    End Sub

    Public Sub New()
        ' The settings font is assigned here without Clone, so _myFont refers to the settings
        ' object unless the EditMyFont round-trip replaces it with a parsed Font.
        MyFont = FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupTitle
        TitleColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupTitle
    End Sub

#End Region

End Class
End Namespace
