Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace DocData

    ''' <summary>
    ''' Define a text block. Text blocks are used for labels, instructions, etc. The text can include labels.
    ''' </summary>
    Public Class TextElement
        Inherits DocData.DesignElement

#Region "Public Properties"

        ''' <summary>
        ''' Gets or sets the text.
        ''' </summary>
        ''' <remarks>Maximum of 1000 characters.</remarks>
        <Browsable(True), _
            TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
            Editor(GetType(Properties.Editors.EditorMultiLineText), _
            GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                ' A null value is ignored and the previous text kept. Longer text is cut to its
                ' first 1000 characters, so 1200 characters in leaves characters 1 to 1000.
                If value IsNot Nothing Then
                    If value.Length > 1000 Then
                        _text = value.Substring(0, 1000)
                    Else
                        _text = value
                    End If
                End If
            End Set
        End Property
        Private _text As String = "This is my text block."

        Public Property EditMyFont() As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal value As String)
                ' Assigning the string already stored does nothing. A string that
                ' FontUtilities.GetFontFromPropertyString cannot turn into a font is not kept. The
                ' field is rebuilt from the current font instead, or emptied when there is none,
                ' so the grid always shows the last accepted font.
                If _editMyFont <> value Then
                    Dim f As Font = FontUtilities.GetFontFromPropertyString(value)
                    If f IsNot Nothing Then
                        _editMyFont = value
                        ' The field is set rather than MyFont, because the MyFont setter writes
                        ' EditMyFont again and would come straight back here.
                        _myFont = f
                    Else
                        If _myFont IsNot Nothing Then
                            _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                        Else
                            _editMyFont = String.Empty
                        End If
                    End If
                End If
            End Set
        End Property
        Private _editMyFont As String = String.Empty

        ''' <summary>
        ''' Get or set the font to use for displaying the text. The maximum font size is 144 points.
        ''' </summary>
        <Browsable(True)> _
        Public Property MyFont() As System.Drawing.Font
            Get
                Return _myFont
            End Get
            Set(ByVal value As System.Drawing.Font)
                ' EditMyFont receives the font as name, size and style; a 12 point bold Arial
                ' gives "Arial, 12, Bold". If that string differs from the stored one and parses,
                ' EditMyFont replaces _myFont with the parsed font, so the field can end up
                ' holding a different instance than the one assigned here.
                _myFont = value
                If _myFont IsNot Nothing Then
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    EditMyFont = String.Empty
                End If
            End Set
        End Property
        Private _myFont As Font

        ''' <summary>
        ''' Gets or sets the color used to draw the text.
        ''' </summary>
        <Browsable(True), _
            Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        <ForceEditor()> _
        Public Property MyColor() As System.Drawing.Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                _myColor = value
            End Set
        End Property
        Private _myColor As System.Drawing.Color = Color.Black

        ''' <summary>
        ''' Gets or sets the color used to draw the background.
        ''' </summary>
        <Browsable(True), _
            Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        <ForceEditor()> _
        Public Property MyBackgroundColor() As System.Drawing.Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                _myBackgroundColor = value
            End Set
        End Property
        Private _myBackgroundColor As System.Drawing.Color = Color.White

        ''' <summary>
        ''' Get or set the text alignment.
        ''' </summary>
        ''' <remarks>Valid options are left, center, right and justify.</remarks>
        <Browsable(True)> _
        Public Property TextAlignment() As Enumerations.AlignmentEnumeration
            Get
                Return _textAlignment
            End Get
            Set(ByVal value As Enumerations.AlignmentEnumeration)
                _textAlignment = value
            End Set
        End Property
        Private _textAlignment As Enumerations.AlignmentEnumeration = Enumerations.AlignmentEnumeration.Left

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Populates the specified DocData.PropertyGrid with properties for the element.
        ''' </summary>
        ''' <param name="propGrid">The DocData.PropertyGrid to populate.</param>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim catEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Category
            Dim prp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            Const editButtonStyle As Integer = 15
            Const labelStyle As Integer = 1

            prp = propGrid.AppendProperty(catEnum, labelStyle, "Text", Me, "Text", "")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "Sets the text. Maximum length is 1000 characters."

            ' The grid edits the font through the EditMyFont string, not MyFont, so typed values
            ' pass through its parse-and-revert setter.
            prp = propGrid.AppendProperty(catEnum, editButtonStyle, "Font", Me, "EditMyFont", "")
            prp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "The font used to display the title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            prp = propGrid.AppendProperty(catEnum, labelStyle, "Color", Me, "MyColor", "")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "The color used to display the title text. Press the ellipsis button to display the color selection dialog."

            prp = propGrid.AppendProperty(catEnum, labelStyle, "Background Color", Me, "MyBackgroundColor", "")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."

            prp = propGrid.AppendProperty(catEnum, labelStyle, "Text Alignment", Me, "TextAlignment", "")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "Determines the alignment for the text."

            ' Define the standard border and padding properties.
            Border.GetProperties(propGrid, catEnum, "Border")
            ' Border and padding entries are appended after the element's own properties, under
            ' the same category.
            Padding.GetProperties(propGrid, catEnum, "Padding")
        End Sub

        ''' <summary>
        ''' Creates a new instance of the class.
        ''' </summary>
        Public Sub New()
            ' Dispose disposes _myFont, so the element takes its font from
            ' FontUtilities.GetFontClone rather than holding the settings font. Going through
            ' MyFont instead of the field also fills EditMyFont. FormWorkspace.AppSettings must be
            ' loaded before any element is created.
            MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontTextBlocks)
            MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorTextBlocks
            ' ElementName is the XML element name that WriteElement writes, so changing it changes
            ' the saved format.
            ElementName = "TextBlockElement"
            Name = "Text Block"
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            Border.LineWidth = 0
        End Sub

#Region "Display Generation"

        ''' <summary>
        ''' Generates the DisplayElements for an element and adds it to the column.
        ''' </summary>
        ''' <param name="column">The DisplayColumn to add the items to.</param>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            ' Blank or whitespace-only text is replaced by the LabelSpace resource and written
            ' back through Text. Laying out the element therefore changes its stored text, and
            ' GetTextLines never receives blank text.
            If Text.Trim = String.Empty Then
                Text = My.Resources.LabelSpace
            End If
            'draw the items
            Dim itemLeft As Integer = Padding.Left + Border.LineWidth
            Dim itemRight As Integer = Padding.Right + Border.LineWidth
            ' A 300 wide column with 10 padding on each side and the default border of 0 gives
            ' itemLeft 10, itemRight 10 and itemWidth 280. With a border of 1 it gives 11, 11 and
            ' 276.
            Dim itemWidth As Integer = column.Width - itemLeft - itemRight - (Border.LineWidth * 2)
            'Create an element container
            Dim elm As New DisplayElement
            elm.DataElementIndex = Index
            elm.DataSectionIndex = column.SectionIndex
            elm.Width = column.Width
            elm.BackgroundColor = MyBackgroundColor
            elm.Padding = Padding
            elm.Border = Border
            Dim arrText As ArrayList = Utilities.GetTextLines(Text, itemWidth, MyFont)
            Dim fontHeight As Integer = FontUtilities.GetFontHeight(MyFont)
            ' Each wrapped line becomes its own row holding one TextLineItem, and every row is
            ' exactly one font height tall.
            For i As Integer = 0 To arrText.Count - 1
                Dim row As New DisplayRow(itemWidth, itemLeft)
                Dim item As New Items.TextLineItem(arrText.Item(i), MyFont, MyColor, itemWidth, TextAlignment)
                item.ElementIndex = Index
                item.SectionIndex = column.SectionIndex
                item.SetLocationLeft(row.CurrentLeft, itemWidth)
                item.SetLocationTop(row.CurrentTop)
                item.Height = fontHeight
                row.Height = fontHeight
                row.MyItems.Add(item)
                elm.Height += row.Height
                elm.Rows.Add(row)
            Next
            ' The element height is the line heights plus vertical padding and both border edges.
            ' Three lines of 16 with padding 10 and border 0 give 48 + 20 = 68. It must be
            ' complete before it is added to column.Height, which accumulates the heights of all
            ' elements placed in the column.
            elm.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
            column.Height += elm.Height
            column.Elements.Add(elm)
        End Sub

        ''' <summary>
        ''' Apply a change in font to the element.
        ''' </summary>
        ''' <param name="applyChangeTo">The type(s) of design elements to change the font for.</param>
        ''' <param name="newFont">The new font.</param>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As System.Drawing.Font)
            If applyChangeTo = Enumerations.FontChangeEnumeration.TextBlocks Then
                ' Only a change aimed at text blocks applies here, and a null font leaves the
                ' current one in place.
                If newFont IsNot Nothing Then
                    MyFont = newFont
                End If
            End If
        End Sub

        ''' <summary>
        ''' Apply a change in color to the element.
        ''' </summary>
        ''' <param name="applyChangeTo">The type(s) of design elements to change the font for.</param>
        ''' <param name="newColor">The new color.</param>
        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As System.Drawing.Color)
            If applyChangeTo = Enumerations.ColorChangeEnumeration.TextBlocks Then
                ' Nothing for a Color is the empty Color value, so Color.Empty is ignored and the
                ' current color kept.
                If newColor <> Nothing Then
                    MyColor = newColor
                End If
            End If
        End Sub
#End Region

#Region "Serialization"

        ''' <summary>
        ''' Write element data to the writer.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to write the element data to.</param>
        ''' <returns>The XmlTextWriter returned by DocData.XmlUtilities.WriteProperties.</returns>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' The properties are wrapped in an element named ElementName. WriteOptions writes the
            ' same properties without the wrapper, leaving the enclosing element to the caller.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' The write order is general properties, then border, then padding; ReadElement and
            ' ReadOptions read in the same order.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Write element options to the writer.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to write the element options to.</param>
        ''' <returns>The XmlTextWriter returned by DocData.XmlUtilities.WriteProperties.</returns>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Read element data from the reader.
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator use to read the element data.</param>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' A null iterator leaves every property at its current value.
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Read element options from the reader.
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator use to read the element options.</param>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Reads the same content as ReadElement, for data written by WriteOptions.
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub
#End Region

#Region "Edit"
        ''' <summary>
        ''' Edit the property item specified by the propertyId.
        ''' </summary>
        ''' <param name="propertyId">The unique PropertyId value for the item to be edited.</param>
        Public Overrides Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean
            ' Only the font button is handled here; any other id returns False.
            Select Case propertyId
                Case Enumerations.PropertyIdEnumeration.ButtonEditFont
                    Return EditFont()
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Show the font selection dialog.
        ''' </summary>
        Private Function EditFont() As Boolean
            Using myFontDialog As New FormFontDialog
            ' Color is edited separately through MyColor, so the dialog's color option is hidden.
            myFontDialog.HideColorOption = True
            myFontDialog.MyFont = MyFont
            ' True is returned only when the user confirms with OK; cancelling leaves the font
            ' unchanged.
            If myFontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                MyFont = myFontDialog.MyFont
                Return True
            Else
                Return False
            End If
            End Using
        End Function
#End Region


#End Region

        ''' <summary>
        ''' Create a copy of the element.
        ''' </summary>
        ''' <returns>A clone of the element.</returns>
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies fields by reference, so Border and Padding are replaced with
            ' their own clones to keep edits on the copy from reaching the original.
            Dim elem As TextElement = CType(MemberwiseClone(), TextElement)
            ' The copy gets its own font, since Dispose disposes it.
            elem._myFont = CType(_myFont.Clone, Font)
            elem.Border = CType(Border.Clone, Properties.Common.BorderProperties)
            elem.Padding = CType(Padding.Clone, Properties.Common.PaddingProperties)
            elem = CType(MyBase.Clone(elem), TextElement)
            Return elem
        End Function

#Region "IDisposable Support"

        ''' <summary>
        ''' Free resources owned by this object.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                ' disposedValue makes repeat calls do nothing. The Finally passes the call to the
                ' base class even when disposing the font throws.
                If Not disposedValue Then
                    If disposing Then
                        _myFont.Dispose()
                    End If
                End If
                disposedValue = True
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Indicates whether this colletion has been disposed.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls
#End Region

    End Class

    ''' <summary>
    ''' Define a title block. Title blocks are used for flyer titles, column headings, etc. The text can include labels.
    ''' </summary>
    Public Class TitleElement
        Inherits DocData.DesignElement

#Region "Public Properties"

        ''' <summary>
        ''' Gets or sets the text.
        ''' </summary>
        ''' <remarks>Maximum of 500 characters.</remarks>
        <Browsable(True)> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                ' A null value is ignored and the previous text kept. Longer text is cut to its
                ' first 500 characters, so 800 characters in leaves characters 1 to 500.
                If value IsNot Nothing Then
                    If value.Length > 500 Then
                        _text = value.Substring(0, 500)
                    Else
                        _text = value
                    End If
                End If
            End Set
        End Property
        Private _text As String = "MY TITLE"

        Public Property EditMyFont() As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal value As String)
                ' Assigning the stored string does nothing. A string that does not parse to a font
                ' is replaced by one rebuilt from the current font, or emptied when there is none.
                If _editMyFont <> value Then
                    Dim f As Font = FontUtilities.GetFontFromPropertyString(value)
                    If f IsNot Nothing Then
                        _editMyFont = value
                        ' The field is set rather than MyFont, because the MyFont setter writes
                        ' EditMyFont again and would loop back here.
                        _myFont = f
                    Else
                        If _myFont IsNot Nothing Then
                            _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                        Else
                            _editMyFont = String.Empty
                        End If
                    End If
                End If
            End Set
        End Property
        Private _editMyFont As String = String.Empty

        ''' <summary>
        ''' Get or set the font to use for displaying the text. The maximum font size is 144 points.
        ''' </summary>
        <Browsable(True)> _
        Public Property MyFont() As System.Drawing.Font
            Get
                Return _myFont
            End Get
            Set(ByVal value As System.Drawing.Font)
                ' If the rebuilt string differs from the stored one and parses, EditMyFont
                ' replaces _myFont with the parsed font.
                _myFont = value
                If _myFont IsNot Nothing Then
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    EditMyFont = String.Empty
                End If
            End Set
        End Property
        Private _myFont As Font

        ''' <summary>
        ''' Gets or sets the color used to draw the text.
        ''' </summary>
        <Browsable(True), _
            Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        <ForceEditor()> _
        Public Property MyColor() As System.Drawing.Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                _myColor = value
            End Set
        End Property
        Private _myColor As System.Drawing.Color = Color.Black

        ''' <summary>
        ''' Gets or sets the color used to draw the background.
        ''' </summary>
        <Browsable(True), _
            Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        <ForceEditor()> _
        Public Property MyBackgroundColor() As System.Drawing.Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                _myBackgroundColor = value
            End Set
        End Property
        Private _myBackgroundColor As System.Drawing.Color = Color.White

        ''' <summary>
        ''' Get or set the text alignment.
        ''' </summary>
        ''' <remarks>Valid options are left, center, right and justify.</remarks>
        <Browsable(True)> _
        Public Property TextAlignment() As Enumerations.AlignmentEnumeration
            Get
                Return _textAlignment
            End Get
            Set(ByVal value As Enumerations.AlignmentEnumeration)
                _textAlignment = value
            End Set
        End Property
        Private _textAlignment As Enumerations.AlignmentEnumeration = Enumerations.AlignmentEnumeration.Left

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Populates the specified DocData.PropertyGrid with properties for the element.
        ''' </summary>
        ''' <param name="propGrid">The DocData.PropertyGrid to populate.</param>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim catEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Title Options")
            catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Category
            Dim prp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            Const editButtonStyle As Integer = 15

            ' Unlike TextElement.Text, which gets its multiline editor from an attribute, the
            ' title text uses the grid's registered multiline feel with a double-height row.
            prp = propGrid.AppendProperty(catEnum, 1, "Title", Me, "Text", "")
            prp.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
            prp.Property.HeightMultiplier = 2
            prp.Property.Look = New PropertyMultilineEditLook()
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "Set the text for the title. Maximum length is 1000 characters."

            ' The grid edits the font through the EditMyFont string, so typed values pass through
            ' its parse-and-revert setter.
            prp = propGrid.AppendProperty(catEnum, editButtonStyle, "Font", Me, "EditMyFont", "")
            prp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "The font used to display the card items. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            prp = propGrid.AppendProperty(catEnum, 1, "Color", Me, "MyColor", "")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "The color used to display the title text. Press the ellipsis button to display the color selection dialog."

            prp = propGrid.AppendProperty(catEnum, 1, "Background Color", Me, "MyBackgroundColor", "")
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."

            prp = propGrid.AppendProperty(catEnum, 1, "Text Alignment", Me, "TextAlignment", "")
            prp.Property.Value.ForeColor = Color.MidnightBlue
            prp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prp.Property.Comment = "Determines the alignment for the text."

            ' Define the standard border and padding properties.
            Border.GetProperties(propGrid, catEnum, "Border")
            Padding.GetProperties(propGrid, catEnum, "Padding")
        End Sub

        ''' <summary>
        ''' Creates a new instance of the class.
        ''' </summary>
        Public Sub New()
            ' Titles default to the title font and color settings and, unlike text blocks, to a
            ' border of width 1. Dispose disposes _myFont, which is why the font comes from
            ' GetFontClone.
            MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontTitles)
            MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorTitles
            ' ElementName is the XML element name that WriteElement writes, so changing it changes
            ' the saved format.
            ElementName = "TitleElement"
            Name = "Title"
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            Border.LineWidth = 1
        End Sub

#Region "Display Generation"

        ''' <summary>
        ''' Generates the DisplayElements for an element and adds it to the column.
        ''' </summary>
        ''' <param name="column">The DisplayColumn to add the items to.</param>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            ' Blank text is replaced by LabelSpace and stored back through Text.
            If Text.Trim = String.Empty Then
                Text = My.Resources.LabelSpace
            End If
            'draw the items
            Dim itemLeft As Integer = Padding.Left + Border.LineWidth
            Dim itemRight As Integer = Padding.Right + Border.LineWidth
            ' With the default border of 1 and padding of 10, a 300 wide column gives itemLeft 11,
            ' itemRight 11 and itemWidth 276.
            Dim itemWidth As Integer = column.Width - itemLeft - itemRight - (Border.LineWidth * 2)
            'Create an element container
            Dim elm As New DisplayElement
            elm.DataElementIndex = Index
            elm.DataSectionIndex = column.SectionIndex
            elm.Width = column.Width
            elm.BackgroundColor = MyBackgroundColor
            elm.Padding = Padding
            elm.Border = Border
            Dim arrText As ArrayList = Utilities.GetTextLines(Text, itemWidth, MyFont)
            Dim fontHeight As Integer = FontUtilities.GetFontHeight(MyFont)
            For i As Integer = 0 To arrText.Count - 1
                Dim row As New DisplayRow(itemWidth, itemLeft)
                Dim item As New Items.TextLineItem(arrText.Item(i), MyFont, MyColor, itemWidth, TextAlignment)
                item.ElementIndex = Index
                item.SectionIndex = column.SectionIndex
                item.SetLocationLeft(row.CurrentLeft, itemWidth)
                item.SetLocationTop(row.CurrentTop)
                item.Height = fontHeight
                row.Height = fontHeight
                row.MyItems.Add(item)
                elm.Height += row.Height
                elm.Rows.Add(row)
            Next
            ' Three lines of 20 with padding 10 and border 1 give 60 + 20 + 2 = 82, which is then
            ' added to the column height.
            elm.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
            column.Height += elm.Height
            column.Elements.Add(elm)
        End Sub

        ''' <summary>
        ''' Apply a change in font to the element.
        ''' </summary>
        ''' <param name="applyChangeTo">The type(s) of design elements to change the font for.</param>
        ''' <param name="newFont">The new font.</param>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As System.Drawing.Font)
            If applyChangeTo = Enumerations.FontChangeEnumeration.Titles Then
                ' Only a change aimed at titles applies, and a null font leaves the current one.
                If newFont IsNot Nothing Then
                    MyFont = newFont
                End If
            End If
        End Sub

        ''' <summary>
        ''' Apply a change in color to the element.
        ''' </summary>
        ''' <param name="applyChangeTo">The type(s) of design elements to change the font for.</param>
        ''' <param name="newColor">The new color.</param>
        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As System.Drawing.Color)
            If applyChangeTo = Enumerations.ColorChangeEnumeration.Titles Then
                ' Nothing for a Color is Color.Empty, so an empty color is ignored.
                If newColor <> Nothing Then
                    MyColor = newColor
                End If
            End If
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Write element data to the writer.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to write the element data to.</param>
        ''' <returns>The XmlTextWriter returned by DocData.XmlUtilities.WriteProperties.</returns>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' The properties are wrapped in an element named ElementName; WriteOptions writes them
            ' without the wrapper.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Write element options to the writer.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to write the element options to.</param>
        ''' <returns>The XmlTextWriter returned by DocData.XmlUtilities.WriteProperties.</returns>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Read element data from the reader.
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator use to read the element data.</param>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Reads in write order: general properties, border, padding. A null iterator
                ' changes nothing.
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Read element options from the reader.
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator use to read the element options.</param>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub
#End Region

#Region "Edit"
        ''' <summary>
        ''' Edit the property item specified by the propertyId.
        ''' </summary>
        ''' <param name="propertyId">The unique PropertyId value for the item to be edited.</param>
        Public Overrides Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean
            ' Only the font button is handled; any other id returns False.
            Select Case propertyId
                Case Enumerations.PropertyIdEnumeration.ButtonEditFont
                    Return EditFont()
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Show the font selection dialog.
        ''' </summary>
        Private Function EditFont() As Boolean
            Using myFontDialog As New FormFontDialog
            myFontDialog.HideColorOption = True
            myFontDialog.MyFont = MyFont
            ' True is returned only on OK; cancelling leaves the font unchanged.
            If myFontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                MyFont = myFontDialog.MyFont
                Return True
            Else
                Return False
            End If
            End Using
        End Function
#End Region

#End Region

        ''' <summary>
        ''' Create a copy of the element.
        ''' </summary>
        ''' <returns>A clone of the element.</returns>
        Public Overrides Function Clone() As Object
            ' Border and Padding get their own clones, since MemberwiseClone would leave them
            ' shared with the original.
            Dim elem As TitleElement = CType(MemberwiseClone(), TitleElement)
            ' The copy gets its own font, since Dispose disposes it.
            elem._myFont = CType(_myFont.Clone, Font)
            elem.Border = CType(Border.Clone, Properties.Common.BorderProperties)
            elem.Padding = CType(Padding.Clone, Properties.Common.PaddingProperties)
            elem = CType(MyBase.Clone(elem), TitleElement)
            Return elem
        End Function

#Region "IDisposable Support"

        ''' <summary>
        ''' Free resources owned by this object.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                ' Repeat calls do nothing, and the base class is always called through the
                ' Finally.
                If Not disposedValue Then
                    If disposing Then
                        _myFont.Dispose()
                    End If
                End If
                disposedValue = True
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Indicates whether this colletion has been disposed.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls
#End Region

    End Class
End Namespace
