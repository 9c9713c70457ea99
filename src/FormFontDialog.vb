''' <summary>
''' Lets the user choose a font family, style, size and, optionally, a text color, with a live
''' sample. The chosen values are left in MyFont and MyColor for the caller. The caller sets MyFont,
''' MyColor and HideColorOption before showing the form. Load fills the three combo boxes from
''' MyFont, and the combo events then either rebuild the style list or redraw the sample through
''' ShowSample. ShowSample replaces MyFont only when FontSizeOk passes, so an invalid size leaves
''' the previous font in place. An OK close is blocked until the size is valid.
''' </summary>
Public Class FormFontDialog
    ''' <summary>
    ''' True only while Load is setting up the controls. The change handlers check it so that
    ''' setting Text or SelectedIndex from code does not rebuild styles or redraw the sample before
    ''' setup is done.
    ''' </summary>
    Private m_blockOnFormLoad As Boolean
    Private _myFont As Font
    Public Property MyFont As Font
        Get
            Return _myFont
        End Get
        Set(value As Font)
            _myFont = value
        End Set
    End Property
    Private _myColor As Color
    Public Property MyColor As Color
        Get
            Return _myColor
        End Get
        Set(value As Color)
            _myColor = value
        End Set
    End Property
    Private _hideColorOption As Boolean
    Public Property HideColorOption As Boolean
        Get
            Return _hideColorOption
        End Get
        Set(value As Boolean)
            _hideColorOption = value
        End Set
    End Property
    ''' <summary>
    ''' The dialog's own controls use the system message-box face and style at a fixed 9 points,
    ''' separate from the font being edited.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, 9, f.Style)
    End Sub
    Private Sub FormFontFormat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_blockOnFormLoad = True
        If HideColorOption = True Then
            Me.LabelXColor.Visible = False
            Me.ColorPickerButton1.Visible = False
        End If

        Dim defaultFontName As String
        ' With no font supplied, a 10-point sans-serif default is used so that the lines below can
        ' read its family, style and size.
        If MyFont Is Nothing Then
            MyFont = FontUtilities.GetFullStyleSansSerifFont(10)
        End If
        defaultFontName = MyFont.FontFamily.Name()
        Me.ComboBoxExFont.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxExFont.DrawMode = DrawMode.OwnerDrawVariable
        ComboBoxExFont.LoadFonts()
        Me.ComboBoxExFont.DropDownWidth = 368
        ComboBoxExFont.Text = defaultFontName
        GetFontStyles(defaultFontName)
        ' FontStyle.ToString turns Bold Or Italic into "Bold, Italic", which matches the combined
        ' entry GetFontStyles adds. GetFontStyles must therefore run before this line.
        ComboBoxExStyles.Text = MyFont.Style.ToString()
        GetFontSizes()
        ' CInt rounds the size to a whole number with banker's rounding, so 10.5 becomes 10 and
        ' 11.5 becomes 12.
        ComboBoxExSizes.Text = CInt(MyFont.Size)
        Try
            ColorPickerButton1.SelectedColor = MyColor
        Catch ae As ArgumentException
            'throwing exception for some reason...???
        End Try
        ' Runs while the flag is still set, so MyFont is rebuilt from the combo texts just
        ' selected.
        ShowSample()
        SetStyleColors()
        m_blockOnFormLoad = False
    End Sub
    Private Sub SetStyleColors()
        Dim cc As Color = FontUtilities.GetTextStyleColor()
        Me.ForeColor = cc
        Me.GroupBoxFont.ForeColor = cc
    End Sub

    Private Sub FormFontFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK closes are checked. FontSizeOk shows its own warning and refocuses the size box,
        ' and e.Cancel keeps the dialog open. On a valid close the sample is redrawn, so a size
        ' typed without leaving the box still reaches MyFont.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.FontSizeOk = False Then
                e.Cancel = True
            Else
                ShowSample()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the style list with only the styles the family reports, in the order Regular,
    ''' Italic, Bold, Bold Italic. It keeps the previous choice if it is still offered and otherwise
    ''' selects the first entry. For example, a family with Bold and Italic but no Regular lists
    ''' Italic, Bold and "Bold, Italic", and a previous "Regular" falls back to Italic.
    ''' </summary>
    Private Sub GetFontStyles(ByVal fontName As String)
        Dim prevStyleText As String = ComboBoxExStyles.Text
        Dim fontFam As FontFamily = New FontFamily(fontName)
        ComboBoxExStyles.Items.Clear()
        If fontFam.IsStyleAvailable(FontStyle.Regular) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString())
        End If
        If fontFam.IsStyleAvailable(FontStyle.Italic) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString())
        End If
        If fontFam.IsStyleAvailable(FontStyle.Bold) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString())
        End If
        ' The combined entry is added when Bold and Italic are each available; the combined style
        ' itself is not checked.
        If fontFam.IsStyleAvailable(FontStyle.Italic) = True And fontFam.IsStyleAvailable(FontStyle.Bold) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString() + ", " + FontStyle.Italic.ToString)
        End If
        fontFam.Dispose()
        Dim bFound As Boolean
        Dim i As Integer
        For i = 0 To ComboBoxExStyles.Items.Count - 1
            If ComboBoxExStyles.Items(i).ToString() = prevStyleText Then
                ComboBoxExStyles.Text = prevStyleText
                bFound = True
                Exit For
            End If
        Next i
        If bFound = False Then
            'select the first item
            If ComboBoxExStyles.Items.Count > 0 Then
                ComboBoxExStyles.SelectedIndex = 0
            End If
        End If

    End Sub
    ''' <summary>
    ''' Preset sizes; the user can also type another whole number. It is called only from Load, so
    ''' the list is filled once per dialog.
    ''' </summary>
    Private Sub GetFontSizes()
        ComboBoxExSizes.Items.Add(8)
        ComboBoxExSizes.Items.Add(9)
        ComboBoxExSizes.Items.Add(10)
        ComboBoxExSizes.Items.Add(11)
        ComboBoxExSizes.Items.Add(12)
        ComboBoxExSizes.Items.Add(13)
        ComboBoxExSizes.Items.Add(14)
        ComboBoxExSizes.Items.Add(15)
        ComboBoxExSizes.Items.Add(16)
        ComboBoxExSizes.Items.Add(18)
        ComboBoxExSizes.Items.Add(20)
        ComboBoxExSizes.Items.Add(22)
        ComboBoxExSizes.Items.Add(24)
        ComboBoxExSizes.Items.Add(26)
        ComboBoxExSizes.Items.Add(28)
        ComboBoxExSizes.Items.Add(36)
        ComboBoxExSizes.Items.Add(48)
        ComboBoxExSizes.Items.Add(72)
    End Sub
    ''' <summary>
    ''' Builds the font from the three combo texts. If the constructor throws ArgumentException, it
    ''' falls back to the sans-serif default at the same size. Nothing changes when the size text is
    ''' invalid.
    ''' </summary>
    Private Sub ShowSample()
        If FontSizeOk() = True Then
            Dim sampleStyle As FontStyle = GetFontStyleFromString(ComboBoxExStyles.Text)
            ' FontSizeOk has already confirmed the text is numeric and within 4 to 144.
            Dim fontSize As Single = CSng(ComboBoxExSizes.Text)
            Dim fontName As String = ComboBoxExFont.Text
            Dim myF As Font = Nothing
            Try
                myF = New Font(fontName, fontSize, sampleStyle)
            Catch ex As ArgumentException
                myF = FontUtilities.GetFullStyleSansSerifFont(fontSize)
            End Try

            Me.LabelSampleText.Font = myF
            MyFont = myF
            LabelSampleText.ForeColor = MyColor

        End If
    End Sub
    ''' <summary>
    ''' Turns the strings produced by GetFontStyles back into flags. Any other text, including an
    ''' empty string, gives Regular.
    ''' </summary>
    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As FontStyle
        Dim fstyle As FontStyle
        Select Case styleName
            Case "Regular"
                fstyle = FontStyle.Regular
            Case "Bold"
                fstyle = FontStyle.Bold
            Case "Italic"
                fstyle = FontStyle.Italic
            Case "Bold, Italic"
                fstyle = FontStyle.Bold Or FontStyle.Italic
            Case Else
                fstyle = FontStyle.Regular
        End Select
        Return fstyle
    End Function

    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExFont.SelectedIndexChanged
        If m_blockOnFormLoad Then Exit Sub
        GetFontStyles(ComboBoxExFont.Text)
    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged
        If m_blockOnFormLoad Then Exit Sub
        ShowSample()
    End Sub
    ''' <summary>
    ''' Only numeric characters and control keys such as Backspace get through, so a decimal point
    ''' or minus sign cannot be typed.
    ''' </summary>
    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        Else
            If Char.IsControl(e.KeyChar) = True Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A typed size takes effect on the sample only when the box loses focus, a list entry is
    ''' selected, or OK is pressed.
    ''' </summary>
    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxExSizes.Leave
        If m_blockOnFormLoad Then Exit Sub
        ShowSample()
    End Sub

    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged
        If m_blockOnFormLoad Then Exit Sub
        ShowSample()
    End Sub
    ''' <summary>
    ''' Returns True only for numeric text from 4 to 144 inclusive. Out-of-range text warns and
    ''' refocuses the size box. Non-numeric text falls through and returns the default False with no
    ''' warning.
    ''' </summary>
    Private Function FontSizeOk() As Boolean
        If IsNumeric(ComboBoxExSizes.Text) Then
            Dim sNum As Single = ComboBoxExSizes.Text
            If (sNum < 4) Or (sNum > 144) Then
                Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                ComboBoxExSizes.Focus()
            Else
                Return True
            End If
        End If
    End Function
    Private Sub ColorPickerButton_SelectedColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        ' An empty color is ignored, so MyColor keeps its last real value.
        If ColorPickerButton1.SelectedColor.IsEmpty = False Then
            MyColor = ColorPickerButton1.SelectedColor
            LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
        End If
    End Sub
End Class
