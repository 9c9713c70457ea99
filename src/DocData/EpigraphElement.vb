' Defines an epigraph design element: one quoted text block with its own font, color, background,
' alignment, border and padding. The element is shown in a property grid for editing, laid out
' into display rows one wrapped line at a time, and saved to or loaded from XML. Reading options,
' and reading a design group or template, replaces the text with a random entry from the epigraphs
' file. The element owns its font: cloning copies the font and disposing releases it, so the two
' must stay paired.
Imports System.Xml
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports VisualHint.SmartPropertyGrid

Namespace DocData
Public Class EpigraphElement
  Inherits DesignElement

#Region "constructors"
  ''' <summary>
  ''' The font comes from the workspace epigraph settings through GetFontClone. Dispose later
  ''' disposes whatever font this element holds.
  ''' </summary>
  Public Sub New()
    Me.MyFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontEpigraphs)
    Me.MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorEpigraphs
    Me.ElementName = "EpigraphElement"
    Me.Name = "Epigraph"
    'set padding
    Me.Padding.Left = 10
    Me.Padding.Right = 10
    Me.Padding.Top = 10
    Me.Padding.Bottom = 10
    'set border
    Me.Border.LineWidth = 0
  End Sub
#End Region

#Region "properties"
  Private m_newText As Boolean

  ''' <summary>
  ''' Used until text is set by reading, editing or picking a random epigraph.
  ''' </summary>
  Private _text As String = "You have brains in your head. You have feet in your shoes. You can steer yourself any direction you choose. - Dr. Seuss, ""Oh, the Places You'll Go!"""

  ''' <summary>Gets or sets the epigraph text.</summary>
  <Browsable(True)>
  Public Property Text As String
    Get
      Return Me._text
    End Get
    Set(ByVal value As String)
      ' A null value is ignored and the current text is kept. Longer text is cut to its first 1000
      ' characters, so 1200 characters keep only characters 0 to 999.
      If value IsNot Nothing Then
        If value.Length > 1000 Then
          Me._text = value.Substring(0, 1000)
        Else
          Me._text = value
        End If
      End If
    End Set
  End Property

  ''' <summary>Gets or sets the font used to display the epigraph.</summary>
  Private _editMyFont As String = String.Empty    'Note: Defined separately for use with the font selector control

  Public Property EditMyFont As String
    Get
      Return Me._editMyFont
    End Get
    Set(value As String)
      ' The string has the form "Name, Size, Style". If GetFontFromPropertyString returns no font,
      ' the string is rebuilt from the current font, or cleared if there is none, so the grid
      ' never shows text that does not match the font.
      If Me._editMyFont <> value Then
        Dim font As Font = FontUtilities.GetFontFromPropertyString(value)
        If font IsNot Nothing Then
          Me._editMyFont = value
          Me._myFont = font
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

  Private _myFont As Font

  <Browsable(True)>
  Public Property MyFont As Font
    Get
      Return Me._myFont
    End Get
    Set(value As Font)
      Me._myFont = value
      ' Setting the font also rebuilds the edit string. If that string differs from the stored
      ' one, the EditMyFont setter parses it and may replace the stored font with the parsed one.
      If Me._myFont IsNot Nothing Then Me.EditMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString Else Me.EditMyFont = String.Empty
    End Set
  End Property
  ''' <summary>Gets or sets the color used to display the epigraph text.</summary>
  <Browsable(True)>
  <ForceEditor()>
  <Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor))>
  Public Property MyColor As Color = Color.Black

  ''' <summary>Gets or sets the color used to display the background.</summary>
  <Browsable(True)>
  <ForceEditor()>
  <Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor))>
  Public Property MyBackgroundColor As Color = Color.White

  ''' <summary>Gets or sets the alignment format for the text.</summary>
  <Browsable(True)>
  Public Property TextAlignment As Enumerations.AlignmentEnumeration = Enumerations.AlignmentEnumeration.Left
#End Region

#Region "methods"
  Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
    If propGrid Is Nothing Then
      Throw New ArgumentNullException(NameOf(propGrid))
    End If
    ' Each row is bound to the named property of this object, so renaming a property also means
    ' changing its string here. The Refresh tag is set on every row.
    Dim cat As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
    cat.Property.Tag = Enumerations.PropertyTagEnumeration.Category
    Dim root As PropertyEnumerator = Nothing
    ' The Text and Font rows use the edit-button feel, which gives them an ellipsis button for the
    ' selector dialogs.
    root = propGrid.AppendProperty(cat, 12, "Text", Me, "Text", "")
    root.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
    root.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    root.Property.ImageIndex = 0
    root.Property.Comment = "Sets the epigraph text. Maximum length is 1000 characters. Press the ellipsis button to display the epigraph selector."
    root = propGrid.AppendProperty(cat, 15, "Font", Me, "EditMyFont", "")
    root.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
    root.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    root.Property.Comment = "The font used to display the epigraph. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
    root = propGrid.AppendProperty(cat, 1, "Color", Me, "MyColor", "")
    root.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    root.Property.Comment = "The color used to display the epigraph text. Press the ellipsis button to display the color selection dialog."
    root = propGrid.AppendProperty(cat, 1, "Background Color", Me, "MyBackgroundColor", "")
    root.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    root.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."
    root = propGrid.AppendProperty(cat, 1, "Text Alignment", Me, "TextAlignment", "")
    root.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
    root.Property.Comment = "Determines the alignment for the text."
    ' Border and padding rows are added under the same "Element Options" category.
    Me.Border.GetProperties(propGrid, cat, "Border")
    Me.Padding.GetProperties(propGrid, cat, "Padding")
  End Sub

#End Region

#Region "methods"
  Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
    ' Blank text is replaced so that at least one line is laid out.
    If Me.Text.Trim = String.Empty Then Me.Text = My.Resources.LabelSpace
    Dim itemsText As ArrayList
    Dim item As Items.TextLineItem
    Dim fontHeight As Integer
    Dim row As DisplayRow
    Dim displayElement As DisplayElement
    'get the width of the column space into which the active area must be written
    Dim leftIndent As Integer = Me.Padding.Left + Me.Border.LineWidth
    Dim rightIndent As Integer = Me.Padding.Right + Me.Border.LineWidth
    ' With column width 300, padding 10 on each side and line width 0, both indents are 10 and the
    ' text width is 300 - 10 - 10 - 0 = 280.
    Dim columnSpaceWidth As Integer = column.Width - leftIndent - rightIndent - Me.Border.LineWidth * 2
    'add display element
    displayElement = New DisplayElement()
    displayElement.DataElementIndex = Me.Index
    displayElement.DataSectionIndex = column.SectionIndex
    displayElement.Width = column.Width
    displayElement.BackgroundColor = Me.MyBackgroundColor
    ' The display element is given the same padding and border objects as this element.
    displayElement.Padding = Me.Padding
    displayElement.Border = Me.Border
    'write the text as activity information
    itemsText = Utilities.GetTextLines(Me.Text, columnSpaceWidth, Me.MyFont)
    fontHeight = FontUtilities.GetFontHeight(Me.MyFont)
    ' Each wrapped line becomes its own row holding one text item. The row height and the item
    ' height are both the font height, so the element grows by one font height per line.
    For lineIdx As Integer = 0 To itemsText.Count - 1
      row = New DisplayRow(columnSpaceWidth, leftIndent)
      item = New Items.TextLineItem(CStr(itemsText.Item(lineIdx)), Me.MyFont, Me.MyColor, columnSpaceWidth, Me.TextAlignment)
      item.ElementIndex = Me.Index
      item.SectionIndex = column.SectionIndex
      item.SetLocationLeft(row.CurrentLeft, columnSpaceWidth)
      item.SetLocationTop(row.CurrentTop)
      item.Height = fontHeight
      row.Height = fontHeight
      row.MyItems.Add(item)
      displayElement.Height += row.Height
      displayElement.Rows.Add(row)
    Next
    'add top and bottom padding and borders to the row
    displayElement.Height += (Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2))
    'add the element to the display column
    column.Height += displayElement.Height
    column.Elements.Add(displayElement)
  End Sub

  Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As Font)
    If applyChangeTo = Enumerations.FontChangeEnumeration.Epigraphs Then
      ' A null font is ignored. Change requests meant for other element kinds are ignored as well.
      If newFont IsNot Nothing Then Me.MyFont = newFont
    End If
  End Sub

  Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Color)
    If applyChangeTo = Enumerations.ColorChangeEnumeration.Epigraphs Then
      ' Comparing with Nothing compares with the default Color, so an empty color leaves the
      ' current color unchanged.
      If newColor <> Nothing Then Me.MyColor = newColor
    End If
  End Sub

  Public Sub GetRandomEpigraph()
    Dim filePathEpigraphs As String = FileUtilities.AcquireEpigraphsFilePath
    ' If the file is missing, or GetCustomTextCollection returns Nothing, the built-in default
    ' epigraph is used.
    If System.IO.File.Exists(filePathEpigraphs) = False Then
      Me.GetDefaultEpigraph()
    Else
      Dim epigraphs As ArrayList = XmlUtilities.GetCustomTextCollection(filePathEpigraphs)
      If epigraphs Is Nothing Then
        Me.GetDefaultEpigraph()
      Else
        Dim text As String = String.Empty
        ' An empty collection sets the text to an empty string. AddToDisplayColumn later replaces
        ' that blank text with the space label.
        If epigraphs.Count <> 0 Then
          'get a random epigraph from the collection
          Dim idx As Integer = Utilities.GetNewRandom(epigraphs.Count)
          text = CStr(epigraphs(idx))
        End If
        'set the epigraph text string (which will call procedure to process the lines)
        Me.Text = text
      End If
    End If
  End Sub

  Private Sub GetDefaultEpigraph()
    Me.Text = "The reward of a thing well done is to have done it. - Ralph Waldo Emerson (1803-1882)"
  End Sub

  Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then
      Throw New ArgumentNullException(NameOf(writer))
    End If
    ' The element's properties are wrapped in a start tag named by ElementName. WriteOptions
    ' writes the same properties without that wrapper.
    writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
    writer = XmlUtilities.WriteProperties(writer, Me, "General")
    writer = Me.Border.WriteProperties(writer)
    writer = Me.Padding.WriteProperties(writer)
    writer.WriteEndElement()
    Return writer
  End Function

  Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then
      Throw New ArgumentNullException(NameOf(writer))
    End If
    writer = XmlUtilities.WriteProperties(writer, Me, "General")
    writer = Me.Border.WriteProperties(writer)
    writer = Me.Padding.WriteProperties(writer)
    Return writer
  End Function

  ''' <summary>
  ''' A null iterator skips reading, but the random epigraph rule below still applies.
  ''' </summary>
  Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
    If iterator IsNot Nothing Then
      XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
      Me.Border.ReadProperties(iterator)
      Me.Padding.ReadProperties(iterator)
    End If
    'assign random quote
    If Me.IsDesignGroup OrElse Me.IsTemplate Then
      Me.GetRandomEpigraph()
    End If
  End Sub

  Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
    If iterator IsNot Nothing Then
      XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
      Me.Border.ReadProperties(iterator)
      Me.Padding.ReadProperties(iterator)
    End If
    'assign random quote
    Me.GetRandomEpigraph()
  End Sub

  Public Overrides Function EditItem(propertyId As Enumerations.PropertyIdEnumeration) As Boolean
    ' Any other property id reports that nothing was edited.
    Select Case propertyId
      Case Enumerations.PropertyIdEnumeration.ButtonEditFont
        Return Me.EditFont()
      Case Enumerations.PropertyIdEnumeration.ButtonEditElement1
        Return Me.EditText()
    End Select
    Return False
  End Function

  Public Overrides Function EditElement1() As Boolean
    Return Me.EditText()
  End Function

  Private Function EditText() As Boolean
    ' The dialog starts with the current text. The text changes only when the dialog returns OK.
    Using form1 As New DesignElements.FormEpigraphs
      form1.TextBoxSelection.Text = Me.Text
      Dim dlgResult As DialogResult = form1.ShowDialog()
      If dlgResult = DialogResult.OK Then
        Me.Text = form1.TextBoxSelection.Text
        Return True
      Else
        Return False
      End If
    End Using
  End Function

  Private Function EditFont() As Boolean
    Using frm As New FormFontDialog
    ' Color is edited through MyColor, so the font dialog hides its color option.
    frm.HideColorOption = True
    frm.MyFont = Me.MyFont
    Dim result As Boolean
    If frm.ShowDialog = DialogResult.OK Then
      ' This goes through the MyFont setter, so the edit string shown in the grid is rebuilt too.
      Me.MyFont = frm.MyFont
      result = True
    Else
      result = False
    End If
    Return result
    End Using
  End Function

  Public Overrides Function Clone() As Object
    ' MemberwiseClone shares reference fields. The font, border and padding are therefore replaced
    ' with copies before the base Clone copies the items and the property expansion.
    Dim clonedElement As EpigraphElement = DirectCast(Me.MemberwiseClone, EpigraphElement)
    ' The copy gets its own font, since Dispose disposes it.
    clonedElement._myFont = DirectCast(Me._myFont.Clone, Font)
    clonedElement.Border = DirectCast(Me.Border.Clone, BorderProperties)
    clonedElement.Padding = DirectCast(Me.Padding.Clone, PaddingProperties)
    clonedElement = DirectCast(MyBase.Clone(clonedElement), EpigraphElement)
    Return clonedElement
  End Function
#End Region

#Region "IDisposable Support"

  Private disposedValue As Boolean ' To detect redundant calls

  'IDisposable
  Protected Overrides Sub Dispose(disposing As Boolean)
    Try
      If Not Me.disposedValue Then
        If disposing Then
          ' The base Dispose runs in Finally, so items and the property expansion are still
          ' released if disposing the font throws.
          Me._myFont.Dispose()
        End If
      End If
      Me.disposedValue = True
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

#End Region

End Class
End Namespace
