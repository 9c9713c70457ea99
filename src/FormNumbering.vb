' A dialog that edits numbering settings and the font and color used to draw numbers. The caller
' sets Numbering, FontNumbering and ColorNumbering before showing it. Load copies those values
' into the font combos, the color picker and the radio buttons while m_blockEvents holds back the
' change handlers. Font, style, size and color edits are previewed on LabelSampleText through
' ShowSample. Closing with OK checks the size, then writes the sample label's font and color and
' the checked radio buttons back into the three properties for the caller to read.
Imports System.ComponentModel
Imports System.Globalization

Public Class FormNumbering

    ''' <summary>
    ''' While True, the selection and leave handlers skip their work, so Load can fill the controls
    ''' without each assignment rebuilding styles or redrawing the sample.
    ''' </summary>
    Private m_blockEvents As Boolean

    Public Property Numbering() As NumberingProperties
        Get
            Return _numbering
        End Get
        Set(ByVal value As NumberingProperties)
            _numbering = value
        End Set
    End Property
    ''' <summary>
    ''' Closing with OK writes into the object this property holds, so a caller that supplied its
    ''' own instance sees the changes on that instance.
    ''' </summary>
    Private _numbering As New NumberingProperties

    Public Property FontNumbering() As Font
        Get
            Return _fontNumbering
        End Get
        Set(ByVal value As Font)
            _fontNumbering = value
        End Set
    End Property
    ''' <summary>
    ''' There is no default value, and Load reads Name, Style and Size from it, so the caller must
    ''' set it before the form loads.
    ''' </summary>
    Private _fontNumbering As Font

    Public Property ColorNumbering() As Color
        Get
            Return _colorNumbering
        End Get
        Set(ByVal value As Color)
            _colorNumbering = value
        End Set
    End Property
    Private _colorNumbering As Color

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' A new Font is built from the system message box font's name, size and style so the
        ' dialog uses that face.
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
    End Sub

    ''' <summary>
    ''' F1 context-sensitive help
    ''' </summary>
    Private Sub FormNumbering_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "DocumentNumbering.htm")
    End Sub
    ''' <summary>
    ''' Question mark context-sensitive help
    ''' </summary>
    Private Sub FormNumbering_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.HelpButtonClicked
        ' Cancelling skips the default question-mark behaviour and opens the help topic straight
        ' away.
        e.Cancel = True
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "DocumentNumbering.htm")
    End Sub

    Private Sub FormNumbering_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is set first so the control assignments below do not fire the change handlers.
        m_blockEvents = True
        ComboBoxExFont.LoadFonts()
        ComboBoxExFont.DropDownWidth = 368
        GetFontSizes()
        ComboBoxExFont.Text = FontNumbering.Name
        ' The style list is built for the stored family first, so the next line can select one of
        ' its entries.
        GetFontStyles(FontNumbering.Name)
        ' FontStyle.ToString turns Bold Or Italic into "Bold, Italic", which matches the combined
        ' item from GetFontStyles and the case in GetFontStyleFromString.
        ComboBoxExStyles.Text = FontNumbering.Style.ToString
        ' The Single is converted to text, so a size such as 10.5 appears as typed text even
        ' though it is not one of the listed items.
        ComboBoxExSizes.Text = FontNumbering.Size
        ColorPickerButton1.SelectedColor = ColorNumbering
        LabelSampleText.ForeColor = ColorNumbering
        ' This is called directly because the handlers are blocked, and it runs only after all
        ' three combos hold values because it reads them.
        ShowSample()

        Select Case Numbering.NumberingSystem
            Case Enumerations.NumberingSystemEnumeration.None
                RadioButtonSystemNone.Checked = True
            Case Enumerations.NumberingSystemEnumeration.Document
                RadioButtonSystemDocument.Checked = True
            Case Enumerations.NumberingSystemEnumeration.ExerciseSet
                RadioButtonSystemExerciseSet.Checked = True
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
                RadioButtonSystemExerciseSetLetterOnly.Checked = True
        End Select

        Select Case Numbering.NumberingStyle
            Case Enumerations.NumberingStyle.Period
                RadioButtonStylePeriod.Checked = True
            Case Enumerations.NumberingStyle.Parenthesis
                RadioButtonStyleParenthesis.Checked = True
            Case Enumerations.NumberingStyle.Circle
                RadioButtonStyleCircle.Checked = True
        End Select

        Select Case Numbering.Direction
            Case Enumerations.NumberingDirectionEnumeration.ByColumn
                RadioButtonByColumn.Checked = True
            Case Enumerations.NumberingDirectionEnumeration.ByRow
                RadioButtonByRow.Checked = True
        End Select

        m_blockEvents = False
    End Sub

    Private Sub FormNumbering_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only OK writes anything back; any other close leaves all three properties as the caller
        ' set them.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The dialog stays open when the size is out of range, with a warning. A non-numeric
            ' size also keeps it open, but shows no message.
            If Not FontSizeOk() Then
                e.Cancel = True
                Return
            End If
            ' The font comes from the sample label rather than the combos, so the value saved is
            ' the last font ShowSample applied, which may be the sans-serif fallback.
            FontNumbering = LabelSampleText.Font
            ColorNumbering = LabelSampleText.ForeColor
            ' Select Case True picks the first checked button in each group; if none is checked,
            ' the property keeps its earlier value.
            Select Case True
                Case RadioButtonSystemNone.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.None
                Case RadioButtonSystemDocument.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.Document
                Case RadioButtonSystemExerciseSet.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.ExerciseSet
                Case RadioButtonSystemExerciseSetLetterOnly.Checked
                    Numbering.NumberingSystem = Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
            End Select
            Select Case True
                Case RadioButtonStylePeriod.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.Period
                Case RadioButtonStyleParenthesis.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.Parenthesis
                Case RadioButtonStyleCircle.Checked
                    Numbering.NumberingStyle = Enumerations.NumberingStyle.Circle
            End Select
            Select Case True
                Case RadioButtonByColumn.Checked
                    Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByColumn
                Case RadioButtonByRow.Checked
                    Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByRow
            End Select
        End If
    End Sub

    Private Sub ColorPickerButton1_SelectedColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        ' Only the preview changes here; ColorNumbering is taken from the label when the dialog
        ' closes with OK.
        LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
    End Sub

    Private Sub GetFontStyles(ByVal fontName As String)
        Dim fontFam As FontFamily = Nothing
        Try
            ' The current style text is saved before Clear so it can be reselected if the new
            ' family still offers it.
            Dim strStyle As String = ComboBoxExStyles.Text
            ' An unknown family name throws here, and the Finally only disposes, so the exception
            ' reaches the caller.
            fontFam = New FontFamily(fontName)

            ComboBoxExStyles.Items.Clear()
            If fontFam.IsStyleAvailable(FontStyle.Regular) Then ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString)
            If fontFam.IsStyleAvailable(FontStyle.Italic) Then ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString)
            If fontFam.IsStyleAvailable(FontStyle.Bold) Then ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString)
            ' The combined entry is added only when both Italic and Bold exist. For example, a
            ' family with only Regular and Bold gets two items.
            If fontFam.IsStyleAvailable(FontStyle.Italic) And fontFam.IsStyleAvailable(FontStyle.Bold) Then ComboBoxExStyles.Items.Add(String.Format(CultureInfo.InvariantCulture, "{0}, {1}", FontStyle.Bold, FontStyle.Italic))

            Dim i As Integer
            Dim blnFound As Boolean
            For i = 0 To ComboBoxExStyles.Items.Count - 1
                If ComboBoxExStyles.Items.Item(i).ToString = strStyle Then
                    ComboBoxExStyles.Text = strStyle
                    blnFound = True
                    Exit For
                End If
            Next

            If blnFound = False Then
                ' When the previous style is not offered, such as Bold after switching to a family
                ' without bold, the first available style is selected instead.
                If ComboBoxExStyles.Items.Count > 0 Then ComboBoxExStyles.SelectedIndex = 0
            End If
        Finally
            If fontFam IsNot Nothing Then fontFam.Dispose()
        End Try
    End Sub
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
    ''' Nothing happens when the size is invalid, so the label keeps the last valid font.
    ''' </summary>
    Private Sub ShowSample()
        If FontSizeOk() Then
            Dim style As FontStyle = GetFontStyleFromString(ComboBoxExStyles.Text)
            ' This implicit String-to-Single conversion relies on FontSizeOk having already
            ' confirmed that the text is numeric.
            Dim size As Single = ComboBoxExSizes.Text
            Dim familyName As String = ComboBoxExFont.Text
            Dim font As Font = Nothing
            Try
                font = New Font(familyName, size, style)
            Catch ex As ArgumentException
                ' The Font constructor rejects a family or style it cannot create; a sans-serif
                ' font of the same size from FontUtilities is used instead.
                font = FontUtilities.GetFullStyleSansSerifFont(size)
            End Try
            LabelSampleText.Font = font
        End If
    End Sub
    ''' <summary>
    ''' Any other name, including empty text, maps to Regular.
    ''' </summary>
    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As FontStyle
        Select Case styleName
            Case "Regular"
                Return FontStyle.Regular
            Case "Bold"
                Return FontStyle.Bold
            Case "Italic"
                Return FontStyle.Italic
            Case "Bold, Italic"
                Return FontStyle.Bold Or FontStyle.Italic
            Case Else
                Return FontStyle.Regular
        End Select
    End Function
    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExFont.SelectedIndexChanged
        If m_blockEvents = False Then
            ' ShowSample is not called here; the sample is refreshed through the style combo's
            ' change handler when GetFontStyles reselects a style.
            GetFontStyles(ComboBoxExFont.Text)
        End If
    End Sub
    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged
        If m_blockEvents = False Then
            ShowSample()
        End If
    End Sub
    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress
        Select Case True
            ' Only digits and control keys get through, so no decimal separator can be typed and
            ' fractional sizes can arrive only from Load.
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False  'Allows delete and backspace key
            Case Else
                e.Handled = True   'Blocks other keys from being entered
        End Select
    End Sub
    ''' <summary>
    ''' Typing a size raises no SelectedIndexChanged, so the preview is refreshed when focus leaves
    ''' the box.
    ''' </summary>
    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.Leave
        If m_blockEvents = False Then
            ShowSample()
        End If
    End Sub
    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged
        If m_blockEvents = False Then
            ShowSample()
        End If
    End Sub
    Private Function FontSizeOk() As Boolean
        ' Empty or non-numeric text returns False without a warning.
        If IsNumeric(ComboBoxExSizes.Text) Then
            Dim size As Single = ComboBoxExSizes.Text
            ' The allowed range is 4 to 144 inclusive: 3 warns and refocuses the size box, while
            ' 144 passes. ShowSample calls this too, so leaving the box with 200 shows the warning
            ' at once.
            If size < 4 Or size > 144 Then
                Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                ComboBoxExSizes.Focus()
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
End Class
