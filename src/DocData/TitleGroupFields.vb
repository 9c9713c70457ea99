' Holds the four header field captions of a title group together with their font, color and bottom
' padding, and adds them as rows in a SmartPropertyGrid sub-category. The grid edits the font
' through the string property EditMyFont, whose setter parses the text and keeps it paired with
' the Font in MyFont. Setting MyFont writes back through EditMyFont, so the text and the font are
' updated together. The constructor takes its font and color from the application settings, and
' Clone gives a shallow copy whose Font reference is shared with the source.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace DocData
Public Class TitleGroupFields
    Implements ICloneable

#Region " Fields Settings "
    Dim _field1 As String = "Name:"
    Dim _field2 As String = "Date:"
    Dim _field3 As String = "Class:"
    Dim _field4 As String = "Teacher:"

    ''' <summary>
    ''' Text form of _myFont as shown in the grid. It starts empty, so the first non-null font
    ''' assigned in the constructor always differs from it and is parsed.
    ''' </summary>
    Dim _editMyFont As String = String.Empty
    Dim _myFont As Font
    Dim _fieldsColor As Color = Color.Black
    ''' <summary>
    ''' Padding under the fields in hundredths of an inch, per the grid help text. The setter stores
    ''' any integer; only the grid validator holds it to 0 to 100.
    ''' </summary>
    Dim _bottomPadding As Integer = 5

    ''' <summary>
    ''' Shallow copy: the strings, the Color and the Integer are independent, but the copy and the
    ''' original refer to the same Font object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    <Browsable(True)>
    Public Property Field1() As String
        Get
            Return _field1
        End Get
        Set(ByVal value As String)
            _field1 = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Field2() As String
        Get
            Return _field2
        End Get
        Set(ByVal value As String)
            _field2 = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Field3() As String
        Get
            Return _field3
        End Get
        Set(ByVal value As String)
            _field3 = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Field4() As String
        Get
            Return _field4
        End Get
        Set(ByVal value As String)
            _field4 = value
        End Set
    End Property

    Public Overloads Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            ' Assigning the current text again is a no-op, so nothing is parsed and _myFont is
            ' left as it is.
            If _editMyFont <> value Then

                ' A Nothing result is treated as text that could not be turned into a font.
                Dim tempFont As Font = GetFontFromPropertyString(value)

                If tempFont IsNot Nothing Then
                    ' we succeeded, so save the string and the font
                    _editMyFont = value
                    _myFont = tempFont

                Else
                    ' revert back to last valid
                    If _myFont IsNot Nothing Then
                        ' Rebuilds the text from the last valid font. For example, Arial at 12
                        ' points Bold gives "Arial, 12, Bold", so the grid again shows a value
                        ' that matches _myFont.
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                    Else
                        ' With no font yet there is nothing to revert to, so the text is cleared
                        ' and _myFont stays Nothing.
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
            ' The font is stored first so that a failed parse in EditMyFont reverts to this font
            ' rather than to the previous one.
            _myFont = value
            If _myFont IsNot Nothing Then
                ' Routes through EditMyFont so the text follows the font. If the text changed and
                ' parses, _myFont is replaced by the parsed Font rather than the object passed in.
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
            Else
                ' Clearing the font clears the text. If the text was already empty, the EditMyFont
                ' setter does nothing.
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    <Browsable(True), Editor(GetType(MathResourceStudio6.Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property FieldsColor() As Color
        Get
            Return _fieldsColor
        End Get
        Set(ByVal value As Color)
            _fieldsColor = value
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

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If


        Dim theProp As PropertyEnumerator = Nothing
        Dim theSubcategory As PropertyEnumerator = Nothing

        'add sub category
        theSubcategory = propGrid.AppendSubCategory(categoryEnum, 1, "Fields")
        ' Sample dates are computed each time the rows are built. The help text shows today in
        ' short-date form and three days later in long-date form, both for the current culture.
        Dim currentDate As String = (Now.Date).ToString("d", System.Globalization.CultureInfo.CurrentCulture)
        Dim followDate As String = (Now.Date.AddDays(3)).ToString("D", System.Globalization.CultureInfo.CurrentCulture)
        Dim fieldText As String = "Use the <d> or <D> tags to add an auto date and add days to the date with <d+2>. Example: <d> = " & currentDate & ", <D+3> = " & followDate & "."
        'Field 1
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Top Left", Me, "Field1", "")
        ' Each row in this method is bound to a named property of this object and tagged Refresh.
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the text for the top left field. " & fieldText

        'Field 2
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Top Right", Me, "Field2", "")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the text for the top right field. " & fieldText

        'Field 3
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Bottom Left", Me, "Field3", "")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the text for the bottom left field. " & fieldText

        'Field 4
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Bottom Right", Me, "Field4", "")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Sets the text for the bottom right field. " & fieldText

        'font
        theProp = propGrid.AppendProperty(theSubcategory, 16, "Font", Me, "EditMyFont", "")
        ' The font row is bound to the string EditMyFont with an edit-button feel, so whatever
        ' text ends up in the row goes through that setter's parse-or-revert logic.
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "The font used to display the fields. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        'color
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Color", Me, "FieldsColor", "")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Specify the color used to display the fields. Press the ellipsis button to display the color selection dialog."

        'bottom padding
        theProp = propGrid.AppendProperty(theSubcategory, 5, "Bottom Padding", Me, "BottomPadding", "")
        ' The up-down editor steps the padding; the 0 to 100 bound comes from the validator
        ' attribute on BottomPadding.
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the padding below the fields in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."
    End Sub

    Public Sub New()
        ' Field initializers have already run, so _editMyFont is empty here. The settings font is
        ' cloned so this instance does not hold the application settings' own Font object.
        MyFont = CType(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupFields.Clone(), Font)
        FieldsColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupFields
    End Sub
#End Region

End Class
End Namespace
