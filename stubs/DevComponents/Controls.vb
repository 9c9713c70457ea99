' Stand-in for the DevComponents DotNetBar controls (panels, labels, buttons, input boxes), which no
' package registry serves. Only the members that the program calls, written from its callers.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

  ''' <summary>
  ''' A panel whose background is Style.BackColor1.Color (when set) and draws a single-line
  ''' border on the sides named by Style.BorderSide.
  ''' </summary>
  Public Class PanelEx
    Inherits Panel

    ''' <summary>
    ''' CanvasColor, ColorSchemeStyle and DisabledBackColor are stored only in this stub and never
    ''' read, whereas DotNetBar's PanelEx uses them when it paints.
    ''' </summary>
    Public Property CanvasColor As Color
    Public Property ColorSchemeStyle As eDotNetBarStyle
    Public Property DisabledBackColor As Color
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Style As New ItemStyle

    Public Sub New()
      Me.DoubleBuffered = True
      Me.ResizeRedraw = True
    End Sub

    ''' <summary>Style.BackColor1.Color when set, so that the panel and its children show it.</summary>
    Public Overrides Property BackColor As Color
      Get
        Return If(Style.BackColor1.Color.IsEmpty, MyBase.BackColor, Style.BackColor1.Color)
      End Get
      Set(value As Color)
        MyBase.BackColor = value
      End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      MyBase.OnPaint(e)
      ' Any border type other than SingleLine leaves the panel without a border in this stub,
      ' whereas DotNetBar's PanelEx also draws its other border types.
      If Style.Border <> eBorderType.SingleLine Then Return
      Dim borderColor As Color = If(Style.BorderColor.Color.IsEmpty, SystemColors.ControlDark, Style.BorderColor.Color)
      Dim r As Rectangle = Me.ClientRectangle
      Using pen As New Pen(borderColor)
        If (Style.BorderSide And eBorderSide.Left) <> 0 Then e.Graphics.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom - 1)
        If (Style.BorderSide And eBorderSide.Right) <> 0 Then e.Graphics.DrawLine(pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1)
        If (Style.BorderSide And eBorderSide.Top) <> 0 Then e.Graphics.DrawLine(pen, r.Left, r.Top, r.Right - 1, r.Top)
        If (Style.BorderSide And eBorderSide.Bottom) <> 0 Then e.Graphics.DrawLine(pen, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
      End Using
    End Sub

  End Class

  ''' <summary>
  ''' A label that places its image on the side named by ImagePosition, ImageTextSpacing pixels from
  ''' the text, and aligns the text by TextAlignment and TextLineAlignment.
  ''' </summary>
  Public Class LabelX
    Inherits Label

    Private _image As Image
    Private _imagePosition As eImagePosition
    Private _imageTextSpacing As Integer
    Private _textAlignment As StringAlignment = StringAlignment.Near
    Private _textLineAlignment As StringAlignment = StringAlignment.Center
    Private _wordWrap As Boolean

    ''' <summary>
    ''' BackgroundStyle and Style are stored only in this stub and never drawn, whereas DotNetBar's
    ''' LabelX paints its background and border from BackgroundStyle.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BackgroundStyle As New ElementStyle
    Public Property Style As eDotNetBarStyle

    Public Shadows Property Image As Image
      Get
        Return _image
      End Get
      Set(value As Image)
        _image = value
        Me.Invalidate()
      End Set
    End Property

    Public Property ImagePosition As eImagePosition
      Get
        Return _imagePosition
      End Get
      Set(value As eImagePosition)
        _imagePosition = value
        Me.Invalidate()
      End Set
    End Property

    Public Property ImageTextSpacing As Integer
      Get
        Return _imageTextSpacing
      End Get
      Set(value As Integer)
        _imageTextSpacing = value
        Me.Invalidate()
      End Set
    End Property

    Public Property TextAlignment As StringAlignment
      Get
        Return _textAlignment
      End Get
      Set(value As StringAlignment)
        _textAlignment = value
        Me.Invalidate()
      End Set
    End Property

    Public Property TextLineAlignment As StringAlignment
      Get
        Return _textLineAlignment
      End Get
      Set(value As StringAlignment)
        _textLineAlignment = value
        Me.Invalidate()
      End Set
    End Property

    Public Property WordWrap As Boolean
      Get
        Return _wordWrap
      End Get
      Set(value As Boolean)
        _wordWrap = value
        Me.Invalidate()
      End Set
    End Property

    ''' <summary>The text's size with room for the image beside or above it.</summary>
    Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
      Dim size As Size = MyBase.GetPreferredSize(proposedSize)
      If _image Is Nothing Then Return size
      If _imagePosition = eImagePosition.Top Then
        Return New Size(Math.Max(size.Width, _image.Width), size.Height + _image.Height + _imageTextSpacing)
      End If
      Return New Size(size.Width + _image.Width + _imageTextSpacing, Math.Max(size.Height, _image.Height))
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      Dim r As Rectangle = Me.ClientRectangle
      r = New Rectangle(r.X + Me.Padding.Left, r.Y + Me.Padding.Top, r.Width - Me.Padding.Horizontal, r.Height - Me.Padding.Vertical)
      If _image IsNot Nothing Then
        Dim imageWidth As Integer = _image.Width + _imageTextSpacing
        Select Case _imagePosition
          Case eImagePosition.Left
            e.Graphics.DrawImage(_image, r.Left, r.Top + (r.Height - _image.Height) \ 2, _image.Width, _image.Height)
            r = New Rectangle(r.Left + imageWidth, r.Top, r.Width - imageWidth, r.Height)
          Case eImagePosition.Right
            e.Graphics.DrawImage(_image, r.Right - _image.Width, r.Top + (r.Height - _image.Height) \ 2, _image.Width, _image.Height)
            r = New Rectangle(r.Left, r.Top, r.Width - imageWidth, r.Height)
          Case eImagePosition.Top
            e.Graphics.DrawImage(_image, r.Left + (r.Width - _image.Width) \ 2, r.Top, _image.Width, _image.Height)
            r = New Rectangle(r.Left, r.Top + _image.Height + _imageTextSpacing, r.Width, r.Height - _image.Height - _imageTextSpacing)
        End Select
      End If
      Using format As New StringFormat()
        format.Alignment = _textAlignment
        format.LineAlignment = _textLineAlignment
        If Not _wordWrap Then format.FormatFlags = StringFormatFlags.NoWrap
        format.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        Using brush As New SolidBrush(If(Me.Enabled, Me.ForeColor, SystemColors.GrayText))
          e.Graphics.DrawString(Me.Text, Me.Font, brush, r, format)
        End Using
      End Using
    End Sub

  End Class

  ''' <summary>A push button that places its image by ImagePosition.</summary>
  Public Class ButtonX
    Inherits Button

    Private _imagePosition As eImagePosition

    ''' <summary>
    ''' ColorTable and Style are stored only in this stub, so the button keeps the plain Windows
    ''' look, whereas in DotNetBar they set the button's colors.
    ''' </summary>
    Public Property ColorTable As eButtonColor
    Public Property Style As eDotNetBarStyle

    Public Property ImagePosition As eImagePosition
      Get
        Return _imagePosition
      End Get
      Set(value As eImagePosition)
        _imagePosition = value
        Select Case value
          Case eImagePosition.Left
            Me.TextImageRelation = TextImageRelation.ImageBeforeText
          Case eImagePosition.Right
            Me.TextImageRelation = TextImageRelation.TextBeforeImage
          Case eImagePosition.Top
            Me.TextImageRelation = TextImageRelation.ImageAboveText
        End Select
      End Set
    End Property

  End Class

  ''' <summary>
  ''' A button that lets the user choose a color with a ColorDialog. The chosen color fills
  ''' SelectedColorImageRectangle within the button's image (or the button's middle, without one),
  ''' and SelectedColorChanged is raised.
  ''' </summary>
  Public Class ColorPickerButton
    Inherits ButtonX

    Private _selectedColor As Color = Color.Empty

    Public Event SelectedColorChanged As EventHandler

    Public Property AutoExpandOnClick As Boolean
    Public Property SelectedColorImageRectangle As Rectangle

    Public Property SelectedColor As Color
      Get
        Return _selectedColor
      End Get
      Set(value As Color)
        If value = _selectedColor Then Return
        _selectedColor = value
        Me.Invalidate()
        RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
      End Set
    End Property

    ''' <summary>
    ''' AutoExpandOnClick is ignored here, and every click opens a ColorDialog, whereas DotNetBar's
    ''' ColorPickerButton shows its own color popup instead.
    ''' </summary>
    Protected Overrides Sub OnClick(e As EventArgs)
      MyBase.OnClick(e)
      Using dialog As New ColorDialog()
        dialog.Color = If(_selectedColor.IsEmpty, Color.Black, _selectedColor)
        dialog.FullOpen = True
        If dialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
          Me.SelectedColor = dialog.Color
        End If
      End Using
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      MyBase.OnPaint(e)
      If _selectedColor.IsEmpty Then Return
      Dim swatch As Rectangle = Me.SelectedColorImageRectangle
      Dim imageSize As Size = If(Me.Image Is Nothing, New Size(swatch.Right + swatch.Left, swatch.Bottom + swatch.Top), Me.Image.Size)
      swatch.Offset((Me.Width - imageSize.Width) \ 2, (Me.Height - imageSize.Height) \ 2)
      Using brush As New SolidBrush(_selectedColor)
        e.Graphics.FillRectangle(brush, swatch)
      End Using
    End Sub

  End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

  ''' <summary>A text box; PreventEnterBeep swallows the Enter key press.</summary>
  Public Class TextBoxX
    Inherits TextBox

    ''' <summary>
    ''' Border and DisabledBackColor are stored only in this stub, whereas DotNetBar's TextBoxX
    ''' draws the border and shows DisabledBackColor while the box is disabled.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Border As New ElementStyle
    Public Property DisabledBackColor As Color
    Public Property PreventEnterBeep As Boolean

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
      If PreventEnterBeep AndAlso e.KeyChar = ControlChars.Cr Then e.Handled = True
      MyBase.OnKeyPress(e)
    End Sub

  End Class

  ''' <summary>A rich text box whose BackColorRichTextBox is its back color.</summary>
  Public Class RichTextBoxEx
    Inherits RichTextBox

    ''' <summary>
    ''' BackgroundStyle is stored only in this stub, whereas DotNetBar's RichTextBoxEx draws its
    ''' border and background from it.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BackgroundStyle As New ElementStyle

    Public Property BackColorRichTextBox As Color
      Get
        Return Me.BackColor
      End Get
      Set(value As Color)
        Me.BackColor = value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' A check box. With CheckBoxStyle RadioButton it behaves as a radio button: a click checks it and
  ''' unchecks the other radio-style CheckBoxX controls of the same parent. CheckBoxPosition puts the
  ''' box left or right of the text; a BackgroundStyle.BackgroundImage is drawn beside the box.
  ''' </summary>
  Public Class CheckBoxX
    Inherits CheckBox

    Private _checkBoxStyle As eCheckBoxStyle
    Private _checkBoxPosition As eCheckBoxPosition

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BackgroundStyle As New ElementStyle
    Public Property CheckValue As Object
    Public Property Style As eDotNetBarStyle

    Public Property CheckBoxStyle As eCheckBoxStyle
      Get
        Return _checkBoxStyle
      End Get
      Set(value As eCheckBoxStyle)
        _checkBoxStyle = value
        Me.AutoCheck = (value <> eCheckBoxStyle.RadioButton)
      End Set
    End Property

    Public Property CheckBoxPosition As eCheckBoxPosition
      Get
        Return _checkBoxPosition
      End Get
      Set(value As eCheckBoxPosition)
        _checkBoxPosition = value
        Me.CheckAlign = If(value = eCheckBoxPosition.Right, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)
      End Set
    End Property

    Protected Overrides Sub OnClick(e As EventArgs)
      If _checkBoxStyle = eCheckBoxStyle.RadioButton Then Me.Checked = True
      MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnCheckedChanged(e As EventArgs)
      If _checkBoxStyle = eCheckBoxStyle.RadioButton AndAlso Me.Checked AndAlso Me.Parent IsNot Nothing Then
        For Each sibling As Control In Me.Parent.Controls
          Dim other As CheckBoxX = TryCast(sibling, CheckBoxX)
          If other IsNot Nothing AndAlso other IsNot Me AndAlso other.CheckBoxStyle = eCheckBoxStyle.RadioButton Then other.Checked = False
        Next
      End If
      MyBase.OnCheckedChanged(e)
    End Sub

    ''' <summary>
    ''' A radio-style box is drawn as a round radio button with its text; a background image is drawn
    ''' beside the box.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      If _checkBoxStyle = eCheckBoxStyle.RadioButton Then
        Using brush As New SolidBrush(Me.BackColor)
          e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        End Using
        ControlPaint.DrawRadioButton(e.Graphics, New Rectangle(1, (Me.Height - 13) \ 2, 13, 13), If(Me.Checked, ButtonState.Checked, ButtonState.Normal))
        TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, New Rectangle(18, 0, Me.Width - 18, Me.Height), If(Me.Enabled, Me.ForeColor, SystemColors.GrayText), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
      Else
        MyBase.OnPaint(e)
      End If
      Dim picture As Image = Me.BackgroundStyle.BackgroundImage
      If picture IsNot Nothing Then
        e.Graphics.DrawImage(picture, If(_checkBoxPosition = eCheckBoxPosition.Right, 0, 18), 0, picture.Width, picture.Height)
      End If
    End Sub

  End Class

  ''' <summary>
  ''' A combo box that draws its own items when owner drawing is on (unless DisableInternalDrawing);
  ''' LoadFonts fills it with the installed font families, each drawn in its own font.
  ''' </summary>
  Public Class ComboBoxEx
    Inherits ComboBox

    Private _fontsLoaded As Boolean

    Public Property DisableInternalDrawing As Boolean
    ''' <summary>
    ''' Style is stored only in this stub, so it does not change how the combo box looks, as it does
    ''' in DotNetBar.
    ''' </summary>
    Public Property Style As eDotNetBarStyle

    ''' <summary>Replaces the items with the names of the installed font families, in alphabetical order.</summary>
    Public Sub LoadFonts()
      Me.BeginUpdate()
      Me.Items.Clear()
      Dim names As New List(Of String)
      For Each family As FontFamily In FontFamily.Families
        names.Add(family.Name)
      Next
      names.Sort(StringComparer.CurrentCultureIgnoreCase)
      Me.Items.AddRange(names.ToArray())
      Me.EndUpdate()
      _fontsLoaded = True
    End Sub

    Protected Overrides Sub OnMeasureItem(e As MeasureItemEventArgs)
      MyBase.OnMeasureItem(e)
      If Not DisableInternalDrawing Then e.ItemHeight = Me.ItemHeight
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
      MyBase.OnDrawItem(e)
      If DisableInternalDrawing OrElse e.Index < 0 OrElse e.Index >= Me.Items.Count Then Return
      e.DrawBackground()
      Dim text As String = Me.GetItemText(Me.Items(e.Index))
      Dim itemFont As Font = Nothing
      If _fontsLoaded AndAlso (e.State And DrawItemState.ComboBoxEdit) = 0 Then
        Try
          itemFont = New Font(text, Me.Font.Size)
        Catch ex As ArgumentException
          itemFont = Nothing
        End Try
      End If
      Dim color As Color = If((e.State And DrawItemState.Selected) <> 0, SystemColors.HighlightText, Me.ForeColor)
      TextRenderer.DrawText(e.Graphics, text, If(itemFont, Me.Font), e.Bounds, color, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
      If itemFont IsNot Nothing Then itemFont.Dispose()
      e.DrawFocusRectangle()
    End Sub

  End Class

End Namespace

Namespace DevComponents.Editors

  ''' <summary>The F2 shortcut of an input's free-text button; stored only.</summary>
  Public Class InputButtonSettings
    Public Property Shortcut As DevComponents.DotNetBar.eShortcut
  End Class

  ''' <summary>A whole-number box with up/down buttons, between MinValue and MaxValue.</summary>
  Public Class IntegerInput
    Inherits NumericUpDown

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property ButtonFreeText As New InputButtonSettings
    ''' <summary>
    ''' ShowUpDown is stored only: the NumericUpDown base always shows its buttons, whereas
    ''' DotNetBar's IntegerInput shows them only when ShowUpDown is true.
    ''' </summary>
    Public Property ShowUpDown As Boolean

    Public Property MinValue As Integer
      Get
        Return CInt(Me.Minimum)
      End Get
      Set(value As Integer)
        Me.Minimum = value
      End Set
    End Property

    Public Property MaxValue As Integer
      Get
        Return CInt(Me.Maximum)
      End Get
      Set(value As Integer)
        Me.Maximum = value
      End Set
    End Property

    Public Shadows Property Value As Integer
      Get
        Return CInt(MyBase.Value)
      End Get
      Set(value As Integer)
        MyBase.Value = value
      End Set
    End Property

  End Class

End Namespace
