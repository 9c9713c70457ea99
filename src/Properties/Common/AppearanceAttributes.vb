' Holds the display settings for an exercise set, its numbering and its answer lines, and shows
' them in a SmartPropertyGrid, writes them to XML, reads them back and copies them.
' AppearanceProperties owns an AnswerLineProperties, a BorderProperties and a PaddingProperties.
' It hands grid building, XML writing, XML reading and cloning to them in a fixed order after
' handling its own values. Each font is held twice, as a Font and as editable text of the form
' "name, size, style", and each font setter keeps the two in step. Constructors take their
' starting values from FormWorkspace.AppSettings, so that object must exist before any of these
' classes is created.
Imports VisualHint.SmartPropertyGrid

Namespace Properties.Common
Public Class AppearanceProperties
    Implements ICloneable

#Region "Properties"

    ''' <summary>
    ''' Defaults to 25. The setter stores any value; the 0 to 300 bound comes only from the
    ''' validator attribute that the grid applies when a user edits the row.
    ''' </summary>
    Private _rowSpacing As Integer = 25
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 300)>
    Public Property RowSpacing() As Integer
        Get
            Return Me._rowSpacing
        End Get
        Set(ByVal value As Integer)
            Me._rowSpacing = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of _myFont that the grid edits. It is set only through this property's own setter
    ''' or by MyFont, which routes through that setter.
    ''' </summary>
    Private _editMyFont As String = String.Empty
    Property EditMyFont() As String
        Get
            Return Me._editMyFont
        End Get
        Set(ByVal myValue As String)
            ' Equal text is ignored, so nothing is re-parsed. Because this writes the _myFont
            ' field rather than the MyFont property, the two setters never call each other in a
            ' loop.
            If Me._editMyFont <> myValue Then
                ' The text follows the format built below. For example, a 12 point bold Arial font
                ' gives "Arial, 12, Bold". Whatever font GetFontFromPropertyString returns
                ' replaces _myFont, so after MyFont = f the stored font need not be the same
                ' object as f.
                Dim newFont As Font = GetFontFromPropertyString(myValue)
                If newFont IsNot Nothing Then

                    Me._editMyFont = myValue
                    Me._myFont = newFont
                Else
                    ' Text that does not parse is discarded. The grid then shows the current font
                    ' rebuilt as text, or empty text if there is no font.
                    If Me._myFont IsNot Nothing Then
                        Me._editMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
                    Else
                        Me._editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer; the constructor fills it from the application's exercise font.
    ''' </summary>
    Private _myFont As Font
    <System.ComponentModel.Browsable(True)>
    Property MyFont() As Font
        Set(ByVal value As Font)
            Me._myFont = value
            If Me._myFont IsNot Nothing Then
                ' Goes through the EditMyFont property rather than its field, so the text is
                ' rebuilt and parsed again through the setter above.
                Me.EditMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
            Else
                Me.EditMyFont = String.Empty
            End If
        End Set
        Get
            Return Me._myFont
        End Get
    End Property

    ''' <summary>
    ''' Black by default, but the constructor replaces it with the application's exercise color. The
    ''' Editor and ForceEditor attributes make the grid edit this row with EditorColor.
    ''' </summary>
    Private _myColor As Color = Color.Black
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor>
    Property MyColor() As Color
        Set(ByVal value As Color)
            Me._myColor = value
        End Set
        Get
            Return Me._myColor
        End Get
    End Property

    ''' <summary>
    ''' Unlike MyColor, the constructor does not touch this value, so a new instance keeps white
    ''' until set or read from XML.
    ''' </summary>
    Private _myBackgroundColor As Color = Color.White
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor>
    Property MyBackgroundColor() As Color
        Set(ByVal value As Color)
            Me._myBackgroundColor = value
        End Set
        Get
            Return Me._myBackgroundColor
        End Get
    End Property

    ''' <summary>
    ''' Red by default and likewise left alone by the constructor.
    ''' </summary>
    Private _myKeyColor As Color = Color.Red
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor>
    Property MyKeyColor() As Color
        Get
            Return Me._myKeyColor
        End Get
        Set(ByVal value As Color)
            Me._myKeyColor = value
        End Set
    End Property

    ''' <summary>
    ''' Each instance creates its own nested object here. Clone then swaps in a copy so that the
    ''' original and the copy never share it.
    ''' </summary>
    Private _padding As PaddingProperties = New PaddingProperties
    Property Padding() As PaddingProperties
        Get
            Return Me._padding
        End Get
        Set(ByVal Value As PaddingProperties)
            Me._padding = Value
        End Set
    End Property

    Private _border As BorderProperties = New BorderProperties
    Property Border() As BorderProperties
        Get
            Return Me._border
        End Get
        Set(ByVal Value As BorderProperties)
            Me._border = Value
        End Set
    End Property

    Private _answerLines As AnswerLineProperties = New AnswerLineProperties
    Property AnswerLines() As AnswerLineProperties
        Get
            Return Me._answerLines
        End Get
        Set(ByVal Value As AnswerLineProperties)
            Me._answerLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Only decides whether GetProperties adds the answer line rows. AnswerLines is still written,
    ''' read and cloned when this is False.
    ''' </summary>
    Private _hasAnswerLines As Boolean = True
    <System.ComponentModel.Browsable(True)>
    Property HasAnswerLines() As Boolean
        Get
            Return Me._hasAnswerLines
        End Get
        Set(ByVal value As Boolean)
            Me._hasAnswerLines = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds one root category with five rows, then the nested subcategories. Each row binds to a
    ''' property by its name as a string, so renaming a property means changing the matching string
    ''' here. Every row is tagged Refresh.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Exercise Set Display Options")
        catRoot.Property.Tag = Enumerations.PropertyTagEnumeration.Category

        Dim prop As PropertyEnumerator = Nothing
        Dim propRadio As PropertyEnumerator = Nothing

        prop = propGrid.AppendProperty(catRoot, 5, "Row Spacing", Me, "RowSpacing", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the spacing between rows of exercises in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 300."

        ' Binds to the text form, not to MyFont, so the user can type a font. The editbutton feel
        ' adds the ellipsis button that the comment text describes.
        prop = propGrid.AppendProperty(catRoot, 9, "Font", Me, "EditMyFont", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The font used to display the exercises. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        prop = propGrid.AppendProperty(catRoot, 1, "Color", Me, "MyColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the exercises. Press the ellipsis button to display the color selection dialog."

        prop = propGrid.AppendProperty(catRoot, 1, "Answer Key Color", Me, "MyKeyColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the answers. Press the ellipsis button to display the color selection dialog."

        prop = propGrid.AppendProperty(catRoot, 1, "Background Color", Me, "MyBackgroundColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the background of the exercise set. Press the ellipsis button to display the color selection dialog."

        ' The subcategories appear in this order under the root category. Answer Lines is left out
        ' when HasAnswerLines is False.
        If Me.HasAnswerLines Then Me.AnswerLines.GetProperties(propGrid, catRoot, "Answer Lines")
        Me.Border.GetProperties(propGrid, catRoot, "Border")
        Me.Padding.GetProperties(propGrid, catRoot, "Border Padding")
    End Sub

    ''' <summary>
    ''' Field initializers, including the nested objects whose constructors also read AppSettings,
    ''' run before this body. Assigning through MyFont also fills EditMyFont.
    ''' </summary>
    Public Sub New()
        MyFont = GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontExercises)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorExercises
    End Sub

    ''' <summary>
    ''' Writes the "Appearance" values and then the three nested objects, in the same order
    ''' ReadProperties reads them. The writer is returned so calls can chain. A Nothing writer is
    ''' returned untouched and nothing is written.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If myWriter IsNot Nothing Then
            XmlUtilities.WriteProperties(myWriter, Me, "Appearance")
            myWriter = Me.AnswerLines.WriteProperties(myWriter)
            myWriter = Me.Border.WriteProperties(myWriter)
            myWriter = Me.Padding.WriteProperties(myWriter)
        End If
        Return myWriter
    End Function

    ''' <summary>
    ''' The same iterator is handed to each nested reader in turn. A Nothing iterator leaves every
    ''' value as it is.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "Appearance", "AppearanceProperties")
            Me.AnswerLines.ReadProperties(myIterator)
            Me.Border.ReadProperties(myIterator)
            Me.Padding.ReadProperties(myIterator)
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly. The three nested objects are therefore replaced
    ''' with their own clones, but _myFont still refers to the same Font object in both the original
    ''' and the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim cloned As AppearanceProperties = DirectCast(MyBase.MemberwiseClone, AppearanceProperties)
        cloned.AnswerLines = CType(Me.AnswerLines.Clone, AnswerLineProperties)
        cloned.Border = CType(Me.Border.Clone, BorderProperties)
        cloned.Padding = CType(Me.Padding.Clone, PaddingProperties)
        Return cloned
    End Function
End Class

''' <summary>
''' Numbering settings follow the same font and color pattern as AppearanceProperties, but have no
''' nested objects.
''' </summary>
Public Class NumberingProperties
    Implements ICloneable

#Region "Properties"

    ''' <summary>
    ''' Defaults to ByRow. The attribute gives the grid the labels "By Row" and "By Column" for the
    ''' list.
    ''' </summary>
    Private _direction As Enumerations.NumberingDirectionEnumeration = Enumerations.NumberingDirectionEnumeration.ByRow
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("By Row", "By Column")>
    Public Property Direction() As Enumerations.NumberingDirectionEnumeration
        Get
            Return Me._direction
        End Get
        Set(ByVal value As Enumerations.NumberingDirectionEnumeration)
            Me._direction = value
        End Set
    End Property

    ''' <summary>
    ''' GetProperties adds no row for Style, so only code or XML can change it.
    ''' </summary>
    Private _style As Enumerations.NumberingStyle = Enumerations.NumberingStyle.Period
    <System.ComponentModel.Browsable(True)>
    Public Property Style() As Enumerations.NumberingStyle
        Get
            Return Me._style
        End Get
        Set(ByVal value As Enumerations.NumberingStyle)
            Me._style = value
        End Set
    End Property

    ''' <summary>
    ''' Works like AppearanceProperties.EditMyFont: parsed text replaces the font, and text that
    ''' does not parse falls back to the current font as text.
    ''' </summary>
    Private _editMyFont As String = String.Empty
    Property EditMyFont() As String
        Get
            Return Me._editMyFont
        End Get
        Set(ByVal myValue As String)
            If Me._editMyFont <> myValue Then
                Dim newFont As Font = GetFontFromPropertyString(myValue)
                If newFont IsNot Nothing Then

                    Me._editMyFont = myValue
                    Me._myFont = newFont
                Else
                    If Me._myFont IsNot Nothing Then
                        Me._editMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
                    Else
                        Me._editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this also refreshes EditMyFont through its setter, as in AppearanceProperties.
    ''' </summary>
    Private _myFont As Font
    <System.ComponentModel.Browsable(True)>
    Property MyFont() As Font
        Set(ByVal value As Font)
            Me._myFont = value
            If Me._myFont IsNot Nothing Then
                Me.EditMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
            Else
                Me.EditMyFont = String.Empty
            End If
        End Set
        Get
            Return Me._myFont
        End Get
    End Property

    Private _myColor As Color = Color.Black
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor>
    Property MyColor() As Color
        Set(ByVal value As Color)
            Me._myColor = value
        End Set
        Get
            Return Me._myColor
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Adds its own root category with three rows: direction as a list, font as editable text with
    ''' a button, and color.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Numbering Display Options")
        catRoot.Property.Tag = Enumerations.PropertyTagEnumeration.Category

        Dim prop As PropertyEnumerator = Nothing

        prop = propGrid.AppendProperty(catRoot, 1, "Numbering Direction", Me, "Direction", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Number by row or by column."

        prop = propGrid.AppendProperty(catRoot, 8, "Font", Me, "EditMyFont", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The font used to display the numbering. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        prop = propGrid.AppendProperty(catRoot, 1, "Color", Me, "MyColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the numbering text. Press the ellipsis button to display the color selection dialog."
    End Sub

    Public Sub New()
        MyFont = GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering
        ' Direction comes from the application defaults. The defaults' own numbering, made while
        ' AppSettings.Numbering is still Nothing, keeps the field initializer, ByRow.
        If FormWorkspace.AppSettings.Numbering IsNot Nothing Then Me.Direction = FormWorkspace.AppSettings.Numbering.Direction
    End Sub

    ''' <summary>
    ''' Writes only the "Numbering" element. A Nothing writer is returned untouched.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then XmlUtilities.WriteProperties(writer, Me, "Numbering")
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator leaves every value as it is.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then XmlUtilities.ReadProperties(iterator, Me, "Numbering", "NumberingProperties")
    End Sub

    ''' <summary>
    ''' A shallow copy. The Font reference is shared with the original; the other fields are value
    ''' types or strings.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return MyBase.MemberwiseClone
    End Function
End Class

''' <summary>
''' Answer line settings. The line style is held both as a grid-facing enum and as a GDI+ DashStyle,
''' and each setter updates the other.
''' </summary>
Public Class AnswerLineProperties
    Implements ICloneable

#Region "Properties"

    ' Colors for objects.
    Private _myAnswerLineColor As Color = Color.Black
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor>
    Property MyAnswerLineColor() As Color
        Set(ByVal value As Color)
            Me._myAnswerLineColor = value
        End Set
        Get
            Return Me._myAnswerLineColor
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 1. The 1 to 10 bound is applied by the grid's validator, not by the setter.
    ''' </summary>
    Private _myAnswerLineWidth As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)>
    Property MyAnswerLineWidth() As Integer
        Set(ByVal value As Integer)
            Me._myAnswerLineWidth = value
        End Set
        Get
            Return Me._myAnswerLineWidth
        End Get
    End Property

    Private _myAnswerLineVisibility As Boolean = True
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Property MyAnswerLineVisibility() As Boolean
        Set(ByVal value As Boolean)
            Me._myAnswerLineVisibility = value
        End Set
        Get
            Return Me._myAnswerLineVisibility
        End Get
    End Property

    ''' <summary>
    ''' Has no Browsable attribute; the grid edits MyAnswerLineStyle instead. Only Solid, Dot and
    ''' Dash are mapped to the enum. Any other DashStyle is stored but leaves _myAnswerLineStyle as
    ''' it was.
    ''' </summary>
    Private _myAnswerLineDashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    <PropertyValueDisplayedAs("Solid", "Dash", "Dot")>
    Property MyAnswerLineDashStyle() As System.Drawing.Drawing2D.DashStyle
        Set(ByVal value As System.Drawing.Drawing2D.DashStyle)
            Me._myAnswerLineDashStyle = value
            Select Case Me._myAnswerLineDashStyle
                Case Drawing2D.DashStyle.Solid
                    Me._myAnswerLineStyle = AppearanceAnswerLinesEnumeration.Solid
                Case Drawing2D.DashStyle.Dot
                    Me._myAnswerLineStyle = AppearanceAnswerLinesEnumeration.Dot
                Case Drawing2D.DashStyle.Dash
                    Me._myAnswerLineStyle = AppearanceAnswerLinesEnumeration.Dash
            End Select
        End Set
        Get
            Return Me._myAnswerLineDashStyle
        End Get
    End Property

    ''' <summary>
    ''' Setting this rewrites the dash style. For example, Dot sets DashStyle.Dot. An enum value
    ''' outside the three cases leaves the dash style as it was.
    ''' </summary>
    Private _myAnswerLineStyle As AppearanceAnswerLinesEnumeration = AppearanceAnswerLinesEnumeration.Solid
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Solid", "Dot", "Dash")>
    Property MyAnswerLineStyle() As AppearanceAnswerLinesEnumeration
        Set(ByVal value As AppearanceAnswerLinesEnumeration)
            Me._myAnswerLineStyle = value
            Select Case Me._myAnswerLineStyle
                Case AppearanceAnswerLinesEnumeration.Solid
                    Me._myAnswerLineDashStyle = Drawing2D.DashStyle.Solid
                Case AppearanceAnswerLinesEnumeration.Dot
                    Me._myAnswerLineDashStyle = Drawing2D.DashStyle.Dot
                Case AppearanceAnswerLinesEnumeration.Dash
                    Me._myAnswerLineDashStyle = Drawing2D.DashStyle.Dash
            End Select
        End Set
        Get
            Return Me._myAnswerLineStyle
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Adds a subcategory named by subcategoryName under the category passed in, with four rows.
    ''' The caller chooses where the subcategory appears.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catRoot As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        catRoot = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        prop = propGrid.AppendProperty(catRoot, 2, "Visible", Me, "MyAnswerLineVisibility", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        ' The checkbox feel edits the value and the checkbox look draws it.
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determine whether answer lines are shown or hidden."

        prop = propGrid.AppendProperty(catRoot, 1, "Color", Me, "MyAnswerLineColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the answer lines. Press the ellipsis button to display the color selection dialog."

        prop = propGrid.AppendProperty(catRoot, 4, "Width", Me, "MyAnswerLineWidth", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Set the width of the answer lines."

        prop = propGrid.AppendProperty(catRoot, 3, "Style", Me, "MyAnswerLineStyle", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the radio row as tall as the number of choices it shows. With three labels, the
        ' row is three lines high, so each button has its own line.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Specify the style of the answer lines."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

    End Sub

    ''' <summary>
    ''' Sets the dash style through its property, so the matching enum is set as well. For example,
    ''' a default of Dash leaves MyAnswerLineStyle at Dash.
    ''' </summary>
    Public Sub New()
        Me.MyAnswerLineColor = FormWorkspace.AppSettings.DefaultAnswerLineColor
        Me.MyAnswerLineDashStyle = FormWorkspace.AppSettings.DefaultAnswerLineDashStyle
        Me.MyAnswerLineVisibility = FormWorkspace.AppSettings.DefaultAnswerLineVisibility
        Me.MyAnswerLineWidth = FormWorkspace.AppSettings.DefaultAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Writes this object's values under "AnswerLine". A Nothing writer is returned untouched.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If myWriter IsNot Nothing Then
            XmlUtilities.WriteProperties(myWriter, Me, "AnswerLine")
        End If
        Return myWriter
    End Function

    Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "AnswerLine")
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy fully separates the two objects here, because every field is a Color
    ''' structure, an Integer, a Boolean or an enum.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function
End Class
End Namespace
