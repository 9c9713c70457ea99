' A dialog where the user picks a color for each of sixteen kinds of document element and marks
' which of them to apply. The caller sets the Color properties before the form loads. Load builds
' one grid row per element from those values and selects the first row. Choosing a color in the
' picker button or the named-color combo recolors every selected row and updates the other
' control; two blocking flags stop the two change handlers from triggering each other. When the
' form closes with OK, the grid is read back into the Color and ApplyColor properties and the
' window bounds are saved.
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style

Public Class FormGlobalColor
    ''' <summary>
    ''' Set while the combo or SelectColor changes the picker, so the picker's change handler
    ''' returns early instead of recoloring rows a second time.
    ''' </summary>
    Private m_blockColorPickerSelectEvent As Boolean
    ''' <summary>
    ''' Set while the picker or SelectColor changes the combo, so the combo's change handler returns
    ''' early instead of recoloring rows.
    ''' </summary>
    Private m_blockColorComboSelectEvent As Boolean

    ''' <summary>
    ''' These hold the colors shown in the grid on load and receive the edited colors on an OK
    ''' close; fields left unset by the caller start as Color.Empty.
    ''' </summary>
    Private _colorExercises As Color
    Private _colorInstructions As Color
    Private _colorNumbering As Color
    Private _colorAnswerBanks As Color
    Private _colorTitles As Color
    Private _colorTextBlocks As Color
    Private _colorEpigraphs As Color
    ''' <summary>
    ''' This field backs the ColorGridLabels property.
    ''' </summary>
    Private _colorGridFont As Color
    Private _colorGridLines As Color
    Private _colorGraphLines As Color
    Private _colorNumberLines As Color
    Private _colorNumberLineLabels As Color
    Private _colorTitleGroupFields As Color
    Private _colorTitleGroupTitle As Color
    Private _colorTitleGroupEpigraph As Color
    Private _colorTitleGroupInstructions As Color

    ''' <summary>
    ''' Filled from each row's ColumnApply cell only when the form closes with OK.
    ''' </summary>
    Private _applyColorExercises As Boolean
    Private _applyColorInstructions As Boolean
    Private _applyColorNumbering As Boolean
    Private _applyColorAnswerBanks As Boolean
    Private _applyColorTextBlocks As Boolean
    Private _applyColorTitles As Boolean
    Private _applyColorEpigraphs As Boolean
    Private _applyColorTitleGroupFields As Boolean
    Private _applyColorTitleGroupTitle As Boolean
    Private _applyColorTitleGroupEpigraph As Boolean
    Private _applyColorGridLabels As Boolean
    Private _applyColorGridLines As Boolean
    Private _applyColorGraphLines As Boolean
    Private _applyColorNumberLines As Boolean
    Private _applyColorNumberLineLabels As Boolean
    Private _applyColorTitleGroupInstructions As Boolean

    ''' <summary>
    ''' CreateElementColorRows reads each Color property to fill a row, and GetElementColorsFromGrid
    ''' reassigns it from the row's swatch.
    ''' </summary>
    Property ColorExercises() As Color
        Get
            Return _colorExercises
        End Get
        Set(value As Color)
            _colorExercises = value
        End Set
    End Property

    Property ColorInstructions() As Color
        Get
            Return _colorInstructions
        End Get
        Set(value As Color)
            _colorInstructions = value
        End Set
    End Property

    Property ColorNumbering() As Color
        Get
            Return _colorNumbering
        End Get
        Set(value As Color)
            _colorNumbering = value
        End Set
    End Property

    Property ColorAnswerBanks() As Color
        Get
            Return _colorAnswerBanks
        End Get
        Set(value As Color)
            _colorAnswerBanks = value
        End Set
    End Property

    Property ColorTitles() As Color
        Get
            Return _colorTitles
        End Get
        Set(value As Color)
            _colorTitles = value
        End Set
    End Property

    Property ColorTextBlocks() As Color
        Get
            Return _colorTextBlocks
        End Get
        Set(value As Color)
            _colorTextBlocks = value
        End Set
    End Property

    Property ColorEpigraphs() As Color
        Get
            Return _colorEpigraphs
        End Get
        Set(value As Color)
            _colorEpigraphs = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in the grid as the "Grid Labels" row.
    ''' </summary>
    Property ColorGridLabels() As Color
        Get
            Return _colorGridFont
        End Get
        Set(value As Color)
            _colorGridFont = value
        End Set
    End Property

    Property ColorGridLines() As Color
        Get
            Return _colorGridLines
        End Get
        Set(value As Color)
            _colorGridLines = value
        End Set
    End Property

    Property ColorGraphLines() As Color
        Get
            Return _colorGraphLines
        End Get
        Set(value As Color)
            _colorGraphLines = value
        End Set
    End Property

    Property ColorNumberLines() As Color
        Get
            Return _colorNumberLines
        End Get
        Set(value As Color)
            _colorNumberLines = value
        End Set
    End Property

    Property ColorNumberLineLabels() As Color
        Get
            Return _colorNumberLineLabels
        End Get
        Set(value As Color)
            _colorNumberLineLabels = value
        End Set
    End Property

    Property ColorTitleGroupFields() As Color
        Get
            Return _colorTitleGroupFields
        End Get
        Set(value As Color)
            _colorTitleGroupFields = value
        End Set
    End Property

    Property ColorTitleGroupTitle() As Color
        Get
            Return _colorTitleGroupTitle
        End Get
        Set(value As Color)
            _colorTitleGroupTitle = value
        End Set
    End Property

    Property ColorTitleGroupEpigraph() As Color
        Get
            Return _colorTitleGroupEpigraph
        End Get
        Set(value As Color)
            _colorTitleGroupEpigraph = value
        End Set
    End Property

    Property ColorTitleGroupInstructions() As Color
        Get
            Return _colorTitleGroupInstructions
        End Get
        Set(value As Color)
            _colorTitleGroupInstructions = value
        End Set
    End Property

    ''' <summary>
    ''' Each ApplyColor property reports whether its element's row was checked in the Apply column
    ''' at OK close.
    ''' </summary>
    Property ApplyColorExercises() As Boolean
        Get
            Return _applyColorExercises
        End Get
        Set(value As Boolean)
            _applyColorExercises = value
        End Set
    End Property

    Property ApplyColorInstructions() As Boolean
        Get
            Return _applyColorInstructions
        End Get
        Set(value As Boolean)
            _applyColorInstructions = value
        End Set
    End Property

    Property ApplyColorNumbering() As Boolean
        Get
            Return _applyColorNumbering
        End Get
        Set(value As Boolean)
            _applyColorNumbering = value
        End Set
    End Property

    Property ApplyColorAnswerBanks() As Boolean
        Get
            Return _applyColorAnswerBanks
        End Get
        Set(value As Boolean)
            _applyColorAnswerBanks = value
        End Set
    End Property

    Property ApplyColorTextBlocks() As Boolean
        Get
            Return _applyColorTextBlocks
        End Get
        Set(value As Boolean)
            _applyColorTextBlocks = value
        End Set
    End Property

    Property ApplyColorTitles() As Boolean
        Get
            Return _applyColorTitles
        End Get
        Set(value As Boolean)
            _applyColorTitles = value
        End Set
    End Property

    Property ApplyColorEpigraphs() As Boolean
        Get
            Return _applyColorEpigraphs
        End Get
        Set(value As Boolean)
            _applyColorEpigraphs = value
        End Set
    End Property

    Property ApplyColorTitleGroupFields() As Boolean
        Get
            Return _applyColorTitleGroupFields
        End Get
        Set(value As Boolean)
            _applyColorTitleGroupFields = value
        End Set
    End Property

    Property ApplyColorTitleGroupTitle() As Boolean
        Get
            Return _applyColorTitleGroupTitle
        End Get
        Set(value As Boolean)
            _applyColorTitleGroupTitle = value
        End Set
    End Property

    Property ApplyColorTitleGroupEpigraph() As Boolean
        Get
            Return _applyColorTitleGroupEpigraph
        End Get
        Set(value As Boolean)
            _applyColorTitleGroupEpigraph = value
        End Set
    End Property

    Property ApplyColorGridLabels() As Boolean
        Get
            Return _applyColorGridLabels
        End Get
        Set(value As Boolean)
            _applyColorGridLabels = value
        End Set
    End Property

    Property ApplyColorGridLines() As Boolean
        Get
            Return _applyColorGridLines
        End Get
        Set(value As Boolean)
            _applyColorGridLines = value
        End Set
    End Property

    Property ApplyColorGraphLines() As Boolean
        Get
            Return _applyColorGraphLines
        End Get
        Set(value As Boolean)
            _applyColorGraphLines = value
        End Set
    End Property

    Property ApplyColorNumberLines() As Boolean
        Get
            Return _applyColorNumberLines
        End Get
        Set(value As Boolean)
            _applyColorNumberLines = value
        End Set
    End Property

    Property ApplyColorNumberLineLabels() As Boolean
        Get
            Return _applyColorNumberLineLabels
        End Get
        Set(value As Boolean)
            _applyColorNumberLineLabels = value
        End Set
    End Property

    Property ApplyColorTitleGroupInstructions() As Boolean
        Get
            Return _applyColorTitleGroupInstructions
        End Get
        Set(value As Boolean)
            _applyColorTitleGroupInstructions = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Every font below uses the system message-box typeface with a fixed point size, and only
        ' the grid body keeps the system size.
        Dim defaultFont As Font = SystemFonts.MessageBoxFont
        ' Add any initialization after the InitializeComponent() call.
        Me.Font = New Font(defaultFont.Name, 9, defaultFont.Style)
        Me.SuperTooltip1.DefaultFont = New Font(defaultFont.Name, 9.75, defaultFont.Style)
        Me.LabelIntroTitle.Font = New Font(defaultFont.Name, 12.75, defaultFont.Style)
        Me.LabelSampleText.Font = New Font(defaultFont.Name, 18, defaultFont.Style)
        Me.SuperGridControl1.Font = New Font(defaultFont.Name, defaultFont.Size, defaultFont.Style)
        Me.SuperGridControl1.DefaultVisualStyles.ColumnHeaderStyles.Default.Font = New Font(defaultFont.Name, 9.75, defaultFont.Style)
        Me.SuperGridControl1.DefaultVisualStyles.CellStyles.Default.Font = New Font(defaultFont.Name, 9, defaultFont.Style)
        Me.SuperGridControl1.DefaultVisualStyles.TitleStyles.Default.Font = New Font(defaultFont.Name, 11.0, defaultFont.Style)

        ' If setting the value raises SelectedValueChanged here, the grid has no rows yet, so
        ' ChangeSelectedElementColors returns at its empty check.
        ColorCombo1.AddStandardColors()
        ColorCombo1.SelectedValue = Color.Black

    End Sub

    ''' <summary>
    ''' Must run before the first row is selected, because CreateElementColorRows reads the Color
    ''' properties the caller set after construction.
    ''' </summary>
    Private Sub FormFontColorFormat_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Sets a starting color for the picker; no rows exist yet, so a change event from this
        ' line recolors nothing.
        Me.ColorPickerButton1.SelectedColor = Color.Black

        ' A saved Left of zero counts as "no saved position", and the dialog then opens 50 pixels
        ' right of and below the workspace window; a window really saved at x = 0 is also treated
        ' this way.
        If FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Left = 0 Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Top
        End If

        ' Size is always taken from settings, whether or not a position was saved.
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Width

        ' The rows must exist before Rows(0) is read below, or that index fails.
        CreateElementColorRows()

        Dim defaultRow As GridRow
        ' Row 0 is the "Exercises" row, the first one added in CreateElementColorRows.
        defaultRow = Me.SuperGridControl1.PrimaryGrid.Rows(0)

        ' Selecting it lets the selection handler load this row's color into the picker, combo and
        ' sample text.
        defaultRow.IsSelected = True

    End Sub

    Private Sub FormGlobalColor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only an OK result copies the grid into the properties and saves the bounds; any other
        ' result leaves the properties as the caller set them.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            GetElementColorsFromGrid()

            ' Bounds are stored only in the Normal state, so a maximized or minimized size is
            ' never saved as the dialog's size.
            If Me.WindowState = FormWindowState.Normal Then
                FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Height = Me.Height
                FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Width = Me.Width
                FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Left = Me.Left
                FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Top = Me.Top
            End If
        End If

    End Sub

    Private Sub ColorPickerButton1_SelectedColorChanged(sender As Object, e As EventArgs) Handles ColorPickerButton1.SelectedColorChanged

        ' Returns when the combo or SelectColor is setting the picker, so one user pick is applied
        ' once.
        If m_blockColorPickerSelectEvent Then Return

        ' Blocks the combo's handler, which would otherwise run ChangeSelectedElementColors again
        ' when the combo is updated below.
        m_blockColorComboSelectEvent = True

        ' The sample label's ForeColor carries the current color; ChangeSelectedElementColors
        ' reads it, so it must be set before that call.
        Me.LabelSampleText.ForeColor = Me.ColorPickerButton1.SelectedColor

        ChangeSelectedElementColors()

        ' Picker colors usually come back as unnamed ARGB values; GetKnownColor maps one to its
        ' named twin, for example a pick equal in ARGB to Red becomes Color.Red, so the combo can
        ' show it, and a color with no named twin clears the combo.
        If Me.LabelSampleText.ForeColor.IsNamedColor Then
            Me.ColorCombo1.SelectedValue = Me.LabelSampleText.ForeColor
        Else
            Dim namedColor As Color
            namedColor = GetKnownColor(Me.LabelSampleText.ForeColor)
            If namedColor.IsNamedColor Then
                Me.ColorCombo1.SelectedValue = namedColor
            Else
                Me.ColorCombo1.SelectedItem = Nothing
            End If
        End If

        ' Cleared only after the combo is updated, so the combo's change event fired above was
        ' ignored.
        m_blockColorComboSelectEvent = False

    End Sub

    Private Sub ColorCombo1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ColorCombo1.SelectedValueChanged

        ' Returns when the picker handler or SelectColor is setting the combo.
        If m_blockColorComboSelectEvent Then Return

        ' Blocks the picker's handler while the picker is synced below.
        m_blockColorPickerSelectEvent = True

        ' SelectedValue is an Object and converts implicitly to Color. When the picker handler or
        ' SelectColor clears the combo, this handler is blocked, so that cleared value does not
        ' reach this line.
        Me.LabelSampleText.ForeColor = Me.ColorCombo1.SelectedValue

        ChangeSelectedElementColors()

        ' Sets the picker last, after the rows are already recolored, so the blocked picker event
        ' has nothing left to do.
        Me.ColorPickerButton1.SelectedColor = Me.LabelSampleText.ForeColor

        m_blockColorPickerSelectEvent = False

    End Sub

    ''' <summary>
    ''' Applies the sample label's color to every selected row, so a multi-row selection receives
    ''' one color in a single step.
    ''' </summary>
    Private Sub ChangeSelectedElementColors()

        Dim gridRows As SelectedElementCollection
        gridRows = Me.SuperGridControl1.PrimaryGrid.GetSelectedRows()

        ' With no selected rows there is nothing to recolor; this also covers calls made before
        ' any rows exist.
        If gridRows.Count = 0 Then Return

        Dim gridRow As GridRow

        For Each gridRow In gridRows
            ' The text column shows a name where one can be found, otherwise the ARGB text from
            ' Color.ToString.
            gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(Me.LabelSampleText.ForeColor)
            ' The swatch background is the value read back on OK, so it is the real stored color,
            ' not the text column.
            gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = Me.LabelSampleText.ForeColor
        Next

    End Sub

    ''' <summary>
    ''' Row order fixes Rows(0) as "Exercises". Each element label here must match a Case string in
    ''' GetElementColorsFromGrid exactly, or that element's color is never read back. The Apply
    ''' column is not set here.
    ''' </summary>
    Private Sub CreateElementColorRows()

        Dim gridRow As GridRow

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Exercises"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorExercises)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorExercises
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Answer Banks"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorAnswerBanks)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorAnswerBanks
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Numbering"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorNumbering)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorNumbering
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Instructions"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorInstructions)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorInstructions
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Titles"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorTitles)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorTitles
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Text Blocks"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorTextBlocks)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorTextBlocks
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Epigraphs"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorEpigraphs)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorEpigraphs
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Title Group - Fields"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorTitleGroupFields)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorTitleGroupFields
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Title Group - Title"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorTitleGroupTitle)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorTitleGroupTitle
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Title Group - Epigraph"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorTitleGroupEpigraph)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorTitleGroupEpigraph
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Title Group - Instructions"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorTitleGroupInstructions)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorTitleGroupInstructions
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Grid Labels"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorGridLabels)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorGridLabels
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Grid Lines"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorGridLines)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorGridLines
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Graph Lines"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorGraphLines)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorGraphLines
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Number Lines"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorNumberLines)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorNumberLines
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

        gridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
        gridRow.Cells("ColumnElement").Value = "Number Line Labels"
        gridRow.Cells("ColumnColor").Value = GetColorStringFromColor(ColorNumberLineLabels)
        gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1 = ColorNumberLineLabels
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(gridRow)

    End Sub

    ''' <summary>
    ''' Reads every row's swatch color and Apply cell back into the properties, matching rows by
    ''' their element label text rather than by position.
    ''' </summary>
    Private Sub GetElementColorsFromGrid()

        Dim gridRow As GridRow

        Dim gridRowDrawingColor As Color

        For Each gridRow In Me.SuperGridControl1.PrimaryGrid.Rows
            ' The swatch background is read instead of parsing the ColumnColor text, which may be
            ' a name or ARGB text.
            gridRowDrawingColor = gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1

            ' A label that matches no Case is skipped, so its property keeps its earlier value.
            Select Case CStr(gridRow.Cells("ColumnElement").Value)
                Case "Exercises"
                    ColorExercises = gridRowDrawingColor
                    ' The cell value is an Object converted implicitly to Boolean; a Nothing value
                    ' becomes False.
                    ApplyColorExercises = gridRow.Cells("ColumnApply").Value
                Case "Answer Banks"
                    ColorAnswerBanks = gridRowDrawingColor
                    ApplyColorAnswerBanks = gridRow.Cells("ColumnApply").Value
                Case "Numbering"
                    ColorNumbering = gridRowDrawingColor
                    ApplyColorNumbering = gridRow.Cells("ColumnApply").Value
                Case "Instructions"
                    ColorInstructions = gridRowDrawingColor
                    ApplyColorInstructions = gridRow.Cells("ColumnApply").Value
                Case "Titles"
                    ColorTitles = gridRowDrawingColor
                    ApplyColorTitles = gridRow.Cells("ColumnApply").Value
                Case "Text Blocks"
                    ColorTextBlocks = gridRowDrawingColor
                    ApplyColorTextBlocks = gridRow.Cells("ColumnApply").Value
                Case "Epigraphs"
                    ColorEpigraphs = gridRowDrawingColor
                    ApplyColorEpigraphs = gridRow.Cells("ColumnApply").Value
                Case "Grid Labels"
                    ColorGridLabels = gridRowDrawingColor
                    ApplyColorGridLabels = gridRow.Cells("ColumnApply").Value
                Case "Grid Lines"
                    ColorGridLines = gridRowDrawingColor
                    ApplyColorGridLines = gridRow.Cells("ColumnApply").Value
                Case "Graph Lines"
                    ColorGraphLines = gridRowDrawingColor
                    ApplyColorGraphLines = gridRow.Cells("ColumnApply").Value
                Case "Number Lines"
                    ColorNumberLines = gridRowDrawingColor
                    ApplyColorNumberLines = gridRow.Cells("ColumnApply").Value
                Case "Number Line Labels"
                    ColorNumberLineLabels = gridRowDrawingColor
                    ApplyColorNumberLineLabels = gridRow.Cells("ColumnApply").Value
                Case "Title Group - Fields"
                    ColorTitleGroupFields = gridRowDrawingColor
                    ApplyColorTitleGroupFields = gridRow.Cells("ColumnApply").Value
                Case "Title Group - Title"
                    ColorTitleGroupTitle = gridRowDrawingColor
                    ApplyColorTitleGroupTitle = gridRow.Cells("ColumnApply").Value
                Case "Title Group - Epigraph"
                    ColorTitleGroupEpigraph = gridRowDrawingColor
                    ApplyColorTitleGroupEpigraph = gridRow.Cells("ColumnApply").Value
                Case "Title Group - Instructions"
                    ColorTitleGroupInstructions = gridRowDrawingColor
                    ApplyColorTitleGroupInstructions = gridRow.Cells("ColumnApply").Value
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Returns a display string for a color: its own name if it already has one, else the name of
    ''' the first non-system known color with equal ARGB, else Color.ToString.
    ''' </summary>
    Private Function GetColorStringFromColor(myColor As Color) As String
        ' An empty result marks "no match yet" for the check after the loop.
        GetColorStringFromColor = String.Empty

        ' Named colors such as Color.Red and colors built with FromKnownColor take this branch and
        ' return their Name directly.
        If myColor.IsNamedColor Then
            GetColorStringFromColor = myColor.Name
        Else
            Dim candidateColor As Color
            Dim knownColorIndex As KnownColor

            ' Scans the KnownColor range from AliceBlue to YellowGreen in enum order and stops at
            ' the first ARGB match; for colors that share one ARGB value, such as Aqua and Cyan,
            ' the name earlier in the enum wins.
            For knownColorIndex = KnownColor.AliceBlue To KnownColor.YellowGreen
                candidateColor = Color.FromKnownColor(knownColorIndex)
                If Not candidateColor.IsSystemColor Then
                    If candidateColor.ToArgb = myColor.ToArgb Then
                        GetColorStringFromColor = candidateColor.Name
                        Exit For
                    End If
                End If
            Next

            ' Reached with no match, for example Color.FromArgb(255, 1, 2, 3), which gives ARGB
            ' text such as "Color [A=255, R=1, G=2, B=3]".
            If GetColorStringFromColor = String.Empty Then
                GetColorStringFromColor = myColor.ToString
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the first non-system known color with the same ARGB as the input, or the input
    ''' unchanged when none matches, so callers test IsNamedColor on the result to tell the two
    ''' cases apart.
    ''' </summary>
    Function GetKnownColor(myUnknownColor As Color) As Color
        GetKnownColor = myUnknownColor

        Dim candidateColor As Color
        Dim knownColorIndex As KnownColor

        ' Same scan as in GetColorStringFromColor: first match in enum order wins and the loop
        ' stops there.
        For knownColorIndex = KnownColor.AliceBlue To KnownColor.YellowGreen
            candidateColor = Color.FromKnownColor(knownColorIndex)
            If Not candidateColor.IsSystemColor Then
                If candidateColor.ToArgb = myUnknownColor.ToArgb Then
                    GetKnownColor = candidateColor
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Fires for user clicks and for the selection made in Load, and each time refreshes the color
    ''' controls from the selected row.
    ''' </summary>
    Private Sub SuperGridControl1_SelectionChanged(sender As Object, e As GridEventArgs) Handles SuperGridControl1.SelectionChanged
        SelectColor()
    End Sub

    ''' <summary>
    ''' Shows the selected row's color in the combo, picker and sample label without writing
    ''' anything back to the grid.
    ''' </summary>
    Private Sub SelectColor()

        Dim gridRows As SelectedElementCollection
        gridRows = Me.SuperGridControl1.PrimaryGrid.GetSelectedRows()

        ' Exit if no rows selected
        If gridRows.Count = 0 Then Return

        ' Exit if multiple rows selected
        If gridRows.Count > 1 Then Return

        Dim gridRow As GridRow
        gridRow = CType(gridRows.Item(0), GridRow)

        ' Both handlers must be blocked. The combo and picker are set before the sample label, so
        ' an unblocked handler would call ChangeSelectedElementColors while the label still held
        ' the previous row's color and paint that color onto this row.
        m_blockColorComboSelectEvent = True
        m_blockColorPickerSelectEvent = True

        Dim gridRowDrawingColor As Color
        gridRowDrawingColor = gridRow.Cells("ColumnDisplayedColor").CellStyles.Default.Background.Color1

        ' Uses the same named-color mapping as the picker handler, so a swatch with an unnamed
        ' ARGB value equal to a known color still shows that color in the combo.
        If gridRowDrawingColor.IsNamedColor Then
            Me.ColorCombo1.SelectedValue = gridRowDrawingColor
        Else
            Dim namedColor As Color
            namedColor = GetKnownColor(gridRowDrawingColor)
            If namedColor.IsNamedColor Then
                Me.ColorCombo1.SelectedValue = namedColor
            Else
                Me.ColorCombo1.SelectedItem = Nothing
            End If
        End If

        Me.ColorPickerButton1.SelectedColor = gridRowDrawingColor
        ' Set last so the sample label matches the row for the next pick.
        Me.LabelSampleText.ForeColor = gridRowDrawingColor

        m_blockColorComboSelectEvent = False
        m_blockColorPickerSelectEvent = False

    End Sub

    ''' <summary>
    ''' Overwrites every row's Apply cell with the given value, so any checks set row by row are
    ''' lost.
    ''' </summary>
    Private Sub CheckApplyAll(checkAll As Boolean)
        Dim gridRow As GridRow

        For Each gridRow In Me.SuperGridControl1.PrimaryGrid.Rows
            gridRow.Cells("ColumnApply").Value = checkAll
        Next
    End Sub

    ''' <summary>
    ''' Checking or unchecking applies that state to every row; unchecking clears all Apply cells,
    ''' including ones checked by hand.
    ''' </summary>
    Private Sub CheckBoxApplyAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxApplyAll.CheckedChanged
        If Me.CheckBoxApplyAll.Checked Then
            CheckApplyAll(True)
        Else
            CheckApplyAll(False)
        End If
    End Sub
End Class
