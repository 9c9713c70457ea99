' Lets the user pick a font for each of thirteen worksheet elements and mark which of them should
' take the new font, then hands the choices back through public properties. The caller sets the
' Font properties before showing the dialog, and Load turns them into grid rows of the form "Name,
' Size, Style". Selecting a single row loads its font into the font, style and size combos.
' Changing the style or size redraws the sample label and copies its font into every selected row.
' Closing with OK validates the size, reads each row back into the Font and Apply properties and
' saves the window bounds.
Option Strict On
Option Explicit On
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar

Public Class FormGlobalFont
#Region "Members"
    ''' <summary>
    ''' True from the constructor until the end of Load, so that filling the combos and selecting
    ''' the first row do not run the sample and write-back handlers and overwrite the grid's font
    ''' strings.
    ''' </summary>
    Private m_blockEvents As Boolean
    'keeps track of which element is being selected - the Apply All Checkbox should not follow through
    Private m_applyAll As Boolean
#End Region 'Members
#Region "Font Public Properties"
    ''' <summary>
    ''' Each Font property below is read once by CreateElementFontRows at Load to fill its row, and
    ''' is replaced with a new Font built from that row's text only after an OK close whose text
    ''' parses; otherwise it keeps whatever the caller set.
    ''' </summary>
    Private _fontExercises As Font
    Public Property FontExercises() As Font
        Get
            Return _fontExercises
        End Get
        Set(ByVal value As Font)
            _fontExercises = value
        End Set
    End Property

    Private _fontInstructions As Font
    Public Property FontInstructions() As Font
        Get
            Return _fontInstructions
        End Get
        Set(ByVal value As Font)
            _fontInstructions = value
        End Set
    End Property

    Private _fontNumbering As Font
    Public Property FontNumbering() As Font
        Get
            Return _fontNumbering
        End Get
        Set(ByVal value As Font)
            _fontNumbering = value
        End Set
    End Property

    Private _fontAnswerBanks As Font
    Public Property FontAnswerBanks() As Font
        Get
            Return _fontAnswerBanks
        End Get
        Set(ByVal value As Font)
            _fontAnswerBanks = value
        End Set
    End Property

    Private _fontTitles As Font
    Public Property FontTitles() As Font
        Get
            Return _fontTitles
        End Get
        Set(ByVal value As Font)
            _fontTitles = value
        End Set
    End Property

    Private _fontTextBlocks As Font
    Public Property FontTextBlocks() As Font
        Get
            Return _fontTextBlocks
        End Get
        Set(ByVal value As Font)
            _fontTextBlocks = value
        End Set
    End Property

    Private _fontEpigraphs As Font
    Public Property FontEpigraphs() As Font
        Get
            Return _fontEpigraphs
        End Get
        Set(ByVal value As Font)
            _fontEpigraphs = value
        End Set
    End Property

    Private _fontGridLabels As Font
    Public Property FontGridLabels() As Font
        Get
            Return _fontGridLabels
        End Get
        Set(ByVal value As Font)
            _fontGridLabels = value
        End Set
    End Property

    Private _fontNumberLineLabels As Font
    Public Property FontNumberLineLabels() As Font
        Get
            Return _fontNumberLineLabels
        End Get
        Set(ByVal value As Font)
            _fontNumberLineLabels = value
        End Set
    End Property

    Private _fontTitleGroupFields As Font
    Public Property FontTitleGroupFields() As Font
        Get
            Return _fontTitleGroupFields
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupFields = value
        End Set
    End Property

    Private _fontTitleGroupTitle As Font
    Public Property FontTitleGroupTitle() As Font
        Get
            Return _fontTitleGroupTitle
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupTitle = value
        End Set
    End Property

    Private _fontTitleGroupEpigraph As Font
    Public Property FontTitleGroupEpigraph() As Font
        Get
            Return _fontTitleGroupEpigraph
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupEpigraph = value
        End Set
    End Property


    Private _fontTitleGroupInstructions As Font
    Public Property FontTitleGroupInstructions() As Font
        Get
            Return _fontTitleGroupInstructions
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupInstructions = value
        End Set
    End Property
#End Region 'Font Public Properties
#Region "ApplyFont Public Properties"
    ''' <summary>
    ''' Each Apply flag is filled from the checkbox cell (column index 2) of the matching row on an
    ''' OK close; rows whose font text fails to parse leave their flag untouched.
    ''' </summary>
    Private _applyFontExercises As Boolean
    Public Property ApplyFontExercises As Boolean
        Get
            Return _applyFontExercises
        End Get
        Set(ByVal value As Boolean)
            _applyFontExercises = value
        End Set
    End Property

    Private _applyFontInstructions As Boolean
    Public Property ApplyFontInstructions As Boolean
        Get
            Return _applyFontInstructions
        End Get
        Set(ByVal value As Boolean)
            _applyFontInstructions = value
        End Set
    End Property

    Private _applyFontNumbering As Boolean
    Public Property ApplyFontNumbering As Boolean
        Get
            Return _applyFontNumbering
        End Get
        Set(ByVal value As Boolean)
            _applyFontNumbering = value
        End Set
    End Property

    Private _applyFontAnswerBanks As Boolean
    Public Property ApplyFontAnswerBanks As Boolean
        Get
            Return _applyFontAnswerBanks
        End Get
        Set(ByVal value As Boolean)
            _applyFontAnswerBanks = value
        End Set
    End Property

    Private _applyFontTextBlocks As Boolean
    Public Property ApplyFontTextBlocks As Boolean
        Get
            Return _applyFontTextBlocks
        End Get
        Set(ByVal value As Boolean)
            _applyFontTextBlocks = value
        End Set
    End Property

    Private _applyFontTitles As Boolean
    Public Property ApplyFontTitles As Boolean
        Get
            Return _applyFontTitles
        End Get
        Set(ByVal value As Boolean)
            _applyFontTitles = value
        End Set
    End Property

    Private _applyFontEpigraphs As Boolean
    Public Property ApplyFontEpigraphs As Boolean
        Get
            Return _applyFontEpigraphs
        End Get
        Set(ByVal value As Boolean)
            _applyFontEpigraphs = value
        End Set
    End Property

    Private _applyFontTitleGroupFields As Boolean
    Public Property ApplyFontTitleGroupFields As Boolean
        Get
            Return _applyFontTitleGroupFields
        End Get
        Set(ByVal value As Boolean)
            _applyFontTitleGroupFields = value
        End Set
    End Property

    Private _applyFontTitleGroupTitle As Boolean
    Public Property ApplyFontTitleGroupTitle As Boolean
        Get
            Return _applyFontTitleGroupTitle
        End Get
        Set(ByVal value As Boolean)
            _applyFontTitleGroupTitle = value
        End Set
    End Property

    Private _applyFontTitleGroupEpigraph As Boolean
    Public Property ApplyFontTitleGroupEpigraph As Boolean
        Get
            Return _applyFontTitleGroupEpigraph
        End Get
        Set(ByVal value As Boolean)
            _applyFontTitleGroupEpigraph = value
        End Set
    End Property

    Private _applyFontGridLabels As Boolean
    Public Property ApplyFontGridLabels As Boolean
        Get
            Return _applyFontGridLabels
        End Get
        Set(ByVal value As Boolean)
            _applyFontGridLabels = value
        End Set
    End Property


    Private _applyFontNumberLineLabels As Boolean
    Public Property ApplyFontNumberLineLabels As Boolean
        Get
            Return _applyFontNumberLineLabels
        End Get
        Set(ByVal value As Boolean)
            _applyFontNumberLineLabels = value
        End Set
    End Property

    Private _applyFontTitleGroupInstructions As Boolean
    Public Property ApplyFontTitleGroupInstructions As Boolean
        Get
            Return _applyFontTitleGroupInstructions
        End Get
        Set(ByVal value As Boolean)
            _applyFontTitleGroupInstructions = value
        End Set
    End Property
#End Region ' ApplyFont Public Properties
#Region "Method/Sub"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        m_blockEvents = True
        ''Set common fonts for form
        Dim myFont As Font = SystemFonts.MessageBoxFont
        ' Fonts are rebuilt from the message box font's name and style at fixed sizes, so the
        ' dialog follows the system UI typeface while the sizes of headers, cells and titles stay
        ' fixed.
        Me.Font = New Font(myFont.Name, myFont.Size, myFont.Style)
        SuperTooltip1.DefaultFont = New Font(myFont.Name, 9.75!, myFont.Style)
        ' *****this form has different logic from other dialogs because the user can apply fonts to the different elements several at a time

        '********labels
        Me.LabelIntroTitle.Font = New Font(myFont.Name, 12.75!, myFont.Style)
        Me.LabelSampleText.Text = "AaBbCcXxYyZz"
        ' The form's ForeColor comes from the shared text style colour rather than the designer's
        ' setting.
        Dim myColor As Color = FontUtilities.GetTextStyleColor()
        Me.ForeColor = myColor

        '*********grid
        Me.SuperGridControl1.Font = New Font(myFont.Name, myFont.Size, myFont.Style)
        'font for column headers
        SuperGridControl1.DefaultVisualStyles.ColumnHeaderStyles.Default.Font = New Font(myFont.Name, 9.75!, myFont.Style)
        'font for cells
        SuperGridControl1.DefaultVisualStyles.CellStyles.Default.Font = New Font(myFont.Name, 9.0!, myFont.Style)
        ' Column headers use 9.75, cells 9 and grid titles 11 points, all in the system message
        ' box typeface.
        SuperGridControl1.DefaultVisualStyles.TitleStyles.Default.Font = New Font(myFont.Name, 11.0!, myFont.Style)

        'preview
        ComboBoxExFont.LoadFonts()
        'Set width of dropdown for fonts
        ComboBoxExFont.DropDownWidth = CInt((368 / 96) * 96)
        ' The size list is filled once here; the size combo still accepts typed values, which
        ' FontSizeOk validates.
        Me.GetFontSizes()
    End Sub
    ''' <summary>
    ''' The saved Left value of 0 is treated as "no saved position", and the form is then placed 50
    ''' pixels right of and below the workspace window's top-left corner. Height and Width are taken
    ''' from the settings in both cases. Rows are created before Rows(0) is read, so the grid is
    ''' never empty at that point. Selecting row 0 fires SelectionChanged, which fills the combos
    ''' from the Exercises row while events are still blocked.
    ''' </summary>
    Private Sub FormFontFormat_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' position the form
        If FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Left = 0 Then
            ' default to under the toolbar, not top left because covers other settings screen
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Width
        Me.CreateElementFontRows()
        Dim myRow As GridRow = CType(SuperGridControl1.PrimaryGrid.Rows(0), GridRow)
        myRow.IsSelected = True
        m_blockEvents = False

    End Sub
    ''' <summary>
    ''' Only an OK result commits anything. A bad size cancels the close so the dialog stays open
    ''' with the warning shown. The bounds are stored only in the Normal window state, so maximized
    ''' or minimized bounds are never written to the settings.
    ''' </summary>
    Private Sub FormFontFormat_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        'Edit form -test fonts before updating format in document
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' ****Apply the selected fonts, and styles, ect - do a check here for font size
        If Me.FontSizeOk = False Then
            e.Cancel = True
            Exit Sub
        Else
            ' The rows are read back before the settings are saved, and only when the size check
            ' passes, so a cancelled close leaves the Font and Apply properties as the caller set
            ' them.
            GetElementFontsFromGrid()
            ' ****save the window state
            ' save last size and location to app settings
            If Me.WindowState = FormWindowState.Normal Then
                FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Height = Me.Height
                FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Width = Me.Width
                FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Left = Me.Left
                FormWorkspace.AppSettings.MyLocationSize.GlobalFontEditorLocationSize.Top = Me.Top
            End If

        End If
    End Sub
    ''' <summary>
    ''' Adds thirteen rows in a fixed order, so Exercises is row 0, the row selected at Load. The
    ''' element label strings must match the Case labels in GetElementFontsFromGrid exactly, or that
    ''' row is silently skipped on close. A Nothing font property gives an empty font cell.
    ''' </summary>
    Private Sub CreateElementFontRows()
        ' add items to the supergrid
        Dim myRow As GridRow
        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Exercises"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontExercises)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Answer Banks"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontAnswerBanks)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Numbering"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontNumbering)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Instructions"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontInstructions)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Titles"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontTitles)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Text Blocks"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontTextBlocks)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Epigraphs"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontEpigraphs)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Title Group - Fields"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontTitleGroupFields)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Title Group - Title"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontTitleGroupTitle)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Title Group - Epigraph"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontTitleGroupEpigraph)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Title Group - Instructions"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontTitleGroupInstructions)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Grid Labels"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontGridLabels)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)

        myRow = SuperGridControl1.PrimaryGrid.NewRow
        myRow.Cells("ColumnElement").Value = "Number Line Labels"
        myRow.Cells("ColumnFont").Value = GetStringFromFont(Me.FontNumberLineLabels)
        SuperGridControl1.PrimaryGrid.Rows.Add(myRow)
    End Sub
    ''' <summary>
    ''' Reads columns by index: 0 is the element label, 1 is the font text and 2 is the apply
    ''' checkbox, so the designer column order must keep ColumnElement and ColumnFont at indexes 0
    ''' and 1. Rows whose label matches no Case are ignored.
    ''' </summary>
    Private Sub GetElementFontsFromGrid()
        ' update the selected font  information on form closing - call from from closing
        Dim elementFont As Font = Nothing
        For Each myGridRow As GridRow In SuperGridControl1.PrimaryGrid.Rows
            ' When the text cannot be turned into a font and Nothing comes back, the element keeps
            ' its previous Font and Apply values.
            elementFont = FontUtilities.GetFontFromPropertyString(CStr(myGridRow.Cells(1).Value))
            If elementFont IsNot Nothing Then
                ' set the font and apply values for this element according to its item
                Select Case CStr(myGridRow.Cells(0).Value)
                    Case "Exercises"
                        ' A fresh Font is built from the parsed font's name, size and style, so
                        ' the property does not share the instance the parser returned.
                        Me.FontExercises = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontExercises = CBool(myGridRow.Cells(2).Value)
                    Case "Answer Banks"
                        Me.FontAnswerBanks = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontAnswerBanks = CBool(myGridRow.Cells(2).Value)
                    Case "Numbering"
                        Me.FontNumbering = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontNumbering = CBool(myGridRow.Cells(2).Value)
                    Case "Instructions"
                        Me.FontInstructions = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontInstructions = CBool(myGridRow.Cells(2).Value)
                    Case "Titles"
                        Me.FontTitles = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontTitles = CBool(myGridRow.Cells(2).Value)
                    Case "Text Blocks"
                        Me.FontTextBlocks = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontTextBlocks = CBool(myGridRow.Cells(2).Value)
                    Case "Epigraphs"
                        Me.FontEpigraphs = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontEpigraphs = CBool(myGridRow.Cells(2).Value)
                    Case "Grid Labels"
                        Me.FontGridLabels = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontGridLabels = CBool(myGridRow.Cells(2).Value)
                    Case "Number Line Labels"
                        Me.FontNumberLineLabels = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontNumberLineLabels = CBool(myGridRow.Cells(2).Value)
                    Case "Title Group - Fields"
                        Me.FontTitleGroupFields = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontTitleGroupFields = CBool(myGridRow.Cells(2).Value)
                    Case "Title Group - Title"
                        Me.FontTitleGroupTitle = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontTitleGroupTitle = CBool(myGridRow.Cells(2).Value)
                    Case "Title Group - Epigraph"
                        Me.FontTitleGroupEpigraph = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontTitleGroupEpigraph = CBool(myGridRow.Cells(2).Value)
                    Case "Title Group - Instructions"
                        Me.FontTitleGroupInstructions = New Font(elementFont.Name, elementFont.Size, elementFont.Style)
                        Me.ApplyFontTitleGroupInstructions = CBool(myGridRow.Cells(2).Value)
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the style list in the order Regular, Italic, Bold, then "Bold, Italic" (only when
    ''' both are available). That combined string matches FontStyle's flag ToString, so it lines up
    ''' with GetFontStyleFromString and with the style part of the grid text. The old style text is
    ''' captured before the list is cleared so it can be restored when the new family supports it.
    ''' </summary>
    Private Sub GetFontStyles(ByVal fontName As String)
        'gets the font styles according to the selected font name and notes which ones are available
        Dim previousStyleWasGood As Boolean
        Dim previousStyle As String = ComboBoxExStyles.Text
        ' The family is created by name from the font combo text and disposed once the available
        ' styles have been checked.
        Dim family As New FontFamily(fontName)
        ComboBoxExStyles.Items.Clear()

        If family.IsStyleAvailable(FontStyle.Regular) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString)
        End If

        If family.IsStyleAvailable(FontStyle.Italic) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString)
        End If

        If family.IsStyleAvailable(FontStyle.Bold) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString)
        End If

        If CBool(family.IsStyleAvailable(FontStyle.Italic) And family.IsStyleAvailable(FontStyle.Bold)) = True Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString & ", " & FontStyle.Italic.ToString)
        End If
        family.Dispose()

        ' keep same font style if selected font has that style available
        Dim k As Integer
        ' Example: moving from a family with "Bold, Italic" to one that has only Regular and Bold
        ' finds no match, so the index-0 fallback below selects Regular.
        For k = 0 To ComboBoxExStyles.Items.Count - 1
            If ComboBoxExStyles.Items(k).ToString = previousStyle Then
                ComboBoxExStyles.Text = previousStyle
                previousStyleWasGood = True
                Exit For
            End If
        Next
        ' if nothing selected, set to first item
        If previousStyleWasGood = False AndAlso ComboBoxExStyles.Items.Count > 0 Then
            ' Setting SelectedIndex raises the styles combo's SelectedIndexChanged event, so
            ' outside Load this also refreshes the sample and writes it into the selected rows.
            ComboBoxExStyles.SelectedIndex = 0

        End If

    End Sub
    ''' <summary>
    ''' Items are added as Integers; the combo's Text, for example "12", is converted with CSng
    ''' wherever a size is read.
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
    ''' Builds the sample from the three combos. Because ChangeSelectedElementFonts copies
    ''' LabelSampleText.Font into the grid, this method must run first in each handler. When the
    ''' size check fails, the label keeps its previous sample font.
    ''' </summary>
    Private Sub ShowSample()

        'show a sample of the currently selected font style attributes

        If Me.FontSizeOk = False Then
            Exit Sub
        Else
            Dim fs As FontStyle
            Dim fontSize As Single
            Dim sampleFont As Font
            Dim ffamily As String
            fs = GetFontStyleFromString(Me.ComboBoxExStyles.Text)
            fontSize = CSng(Me.ComboBoxExSizes.Text)
            ffamily = Me.ComboBoxExFont.Text
            Try
                ' A family and style pair that cannot be created raises ArgumentException, and the
                ' sample falls back to the shared full-style sans serif font at the same size.
                sampleFont = New Font(ffamily, fontSize, fs)
            Catch ex As ArgumentException
                ' use a sans serif font that has all the font styles 
                sampleFont = FontUtilities.GetFullStyleSansSerifFont(fontSize)
            End Try
            Me.LabelSampleText.Font = sampleFont
        End If

    End Sub
    ''' <summary>
    ''' Maps the four strings GetFontStyles offers back to FontStyle values. Anything else,
    ''' including empty text or a combination such as "Bold, Underline", becomes Regular.
    ''' </summary>
    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As FontStyle
        Select Case styleName
            Case FontStyle.Regular.ToString
                Return FontStyle.Regular
            Case FontStyle.Bold.ToString
                Return FontStyle.Bold
            Case FontStyle.Italic.ToString
                Return FontStyle.Italic
            Case FontStyle.Bold.ToString & ", " & FontStyle.Italic.ToString
                Return FontStyle.Bold Or FontStyle.Italic
            Case Else
                Return FontStyle.Regular
        End Select
    End Function
    ''' <summary>
    ''' Changing the family only rebuilds the style list. The sample and the grid are updated
    ''' through the style handler that this rebuild can trigger.
    ''' </summary>
    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxExFont.SelectedIndexChanged
        If m_blockEvents = True Then Exit Sub
        GetFontStyles(ComboBoxExFont.Text)
    End Sub
    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged
        If m_blockEvents = True Then Exit Sub
        ShowSample()
        ChangeSelectedElementFonts()
    End Sub
    ''' <summary>
    ''' The comparison result = Char.IsNumber(...) is true exactly when the key is a digit, since
    ''' result is always True. Digits and control keys such as Backspace pass through, and every
    ''' other key, including the decimal point, is suppressed. Typed sizes are therefore whole
    ''' numbers.
    ''' </summary>
    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress
        ' only allow digits and control keys
        Dim result As Boolean = True
        Select Case (result = Char.IsNumber(e.KeyChar))
            Case True
                e.Handled = False
            Case Else
                Select Case (result = Char.IsControl(e.KeyChar))
                    Case True
                        e.Handled = False
                    Case Else
                        e.Handled = True
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Leaving the size combo commits a typed size. Typing alone raises no event that updates the
    ''' sample.
    ''' </summary>
    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxExSizes.Leave
        If m_blockEvents = True Then Exit Sub
        ShowSample()
        ChangeSelectedElementFonts()

    End Sub
    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged
        If m_blockEvents = True Then Exit Sub
        ShowSample()
        ChangeSelectedElementFonts()

    End Sub
    ''' <summary>
    ''' Non-numeric or empty text returns False with no message. A numeric value outside 4 to 144
    ''' inclusive shows a warning and puts focus back on the size combo. For example, "3" and "200"
    ''' both warn and return False, while "4" and "144" pass. Every call that fails the range shows
    ''' the warning again.
    ''' </summary>
    Private Function FontSizeOk() As Boolean
        If IsNumeric(ComboBoxExSizes.Text) = True Then
            Dim res As Single
            res = CSng(ComboBoxExSizes.Text)
            If res < 4 Or res > 144 Then
                Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                ComboBoxExSizes.Focus()
            Else
                Return True
            End If
        End If
        Return False

    End Function
    ''' <summary>
    ''' Splits a grid font string into the three combos. The style list is rebuilt for the family
    ''' before the style text is set, so the style can match one of the new items. Size is written
    ''' as CStr of a Single, for example "12" or "10.5".
    ''' </summary>
    Private Sub DisplaySelectedFont(ByVal fontString As String)
        Dim selectedFont As Font = Nothing
        selectedFont = FontUtilities.GetFontFromPropertyString(fontString)
        Me.ComboBoxExFont.Text = selectedFont.Name
        GetFontStyles(selectedFont.Name)
        Me.ComboBoxExStyles.Text = selectedFont.Style.ToString
        Me.ComboBoxExSizes.Text = CStr(selectedFont.Size)
    End Sub
    Private Sub ClearSelectedFont()
        Me.ComboBoxExFont.Text = String.Empty
        Me.ComboBoxExStyles.Text = String.Empty
        Me.ComboBoxExSizes.Text = String.Empty
    End Sub
    ''' <summary>
    ''' Writes the same sample font into every selected row, so selecting several rows and then
    ''' changing the style or size changes all of those elements together.
    ''' </summary>
    Private Sub ChangeSelectedElementFonts()
        Dim selectedRows As SelectedElementCollection = SuperGridControl1.PrimaryGrid.GetSelectedRows()
        'dont do anything if nothing selected
        If selectedRows.Count = 0 Then
            Exit Sub
        Else
            For Each myrow As GridRow In selectedRows
                myrow.Cells(1).Value = GetStringFromFont(Me.LabelSampleText.Font)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Produces the text stored in column 1, for example "Arial, 12, Bold, Italic" for a 12-point
    ''' bold italic Arial. Style flags render comma-separated, so the text can hold more than three
    ''' comma-separated parts. A Nothing font gives an empty string.
    ''' </summary>
    Private Function GetStringFromFont(ByVal myFont As Font) As String
        Dim myItem As String = String.Empty
        If myFont IsNot Nothing Then
            myItem = myFont.Name & ", " & CStr(myFont.Size) & ", " & myFont.Style.ToString
        End If

        Return myItem

    End Function
    ''' <summary>
    ''' This handler is not gated by m_blockEvents, which lets the initial row selection in Load
    ''' fill the combos.
    ''' </summary>
    Private Sub SuperGridControl1_SelectionChanged(ByVal sender As Object, ByVal e As GridEventArgs) Handles SuperGridControl1.SelectionChanged
        ' select a row in grid to change single font
        SelectFont()
    End Sub
    ''' <summary>
    ''' The combos are loaded only when exactly one row is selected. With several rows selected they
    ''' keep the last single row's values, which then apply to all selected rows on the next style
    ''' or size change.
    ''' </summary>
    Private Sub SelectFont()
        Dim selectedRows As SelectedElementCollection = SuperGridControl1.PrimaryGrid.GetSelectedRows()
        'dont do anything if nothing selected
        If selectedRows.Count = 0 Then
            Exit Sub
        ElseIf selectedRows.Count > 1 Then
            Exit Sub
        Else
            Dim myRow As GridRow = CType(selectedRows(0), GridRow)
            DisplaySelectedFont(CStr(myRow.Cells("ColumnFont").Value))
        End If
    End Sub
    ''' <summary>
    ''' Sets the apply checkbox cell (column index 2) of every row to the same value, overwriting
    ''' any per-row choices.
    ''' </summary>
    Private Sub CheckApplyAll(ByVal checkAll As Boolean)
        For Each myrow As GridRow In SuperGridControl1.PrimaryGrid.Rows
            myrow.Cells(2).Value = checkAll
        Next

    End Sub
    ''' <summary>
    ''' Runs whenever the checkbox changes, including during initialisation, because it is not gated
    ''' by m_blockEvents.
    ''' </summary>
    Private Sub CheckBoxApplyAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxApplyAll.CheckedChanged
        'Set the checkbox in apply(3) column
        If CheckBoxApplyAll.Checked = True Then
            CheckApplyAll(True)
        Else
            CheckApplyAll(False)
        End If
    End Sub
#End Region 'Method/Sub
End Class
