Imports VisualHint.SmartPropertyGrid

Namespace Coordinates
''' <summary>
''' Exercise set of coordinate grids: each exercise shows lettered points on a grid with a table of
''' their coordinates, to identify (the table asks) or to plot (the table gives). The four-quadrant
''' and the single-quadrant sets differ only in their value-set, point and exercise classes and in
''' the lowest point drawn. Those classes share no base, so their own members (the value set's
''' Coordinates, the exercise's RefreshStructureFormat and the like) are called late-bound. The
''' set and its ValueSets element are saved in the namespace http://www.zallalor.example.
''' </summary>
Public MustInherit Class CoordinatePointsSet(Of TValueSet As {IWriteRead, New}, TCoordinate As New, TExercise As Items.Exercise)
    Inherits DocData.ValueSetExerciseSet(Of TValueSet, TExercise)

#Region " Member Variables "
    ''' <summary>Points are drawn from -QuadrantPoints on four quadrants, from 0 on a single one.</summary>
    Private ReadOnly _fourQuadrants As Boolean
#End Region

#Region " Properties "
    ''' <summary>
    ''' Defaults to "Auto"; the allowed values come from the limited questions-per-row converter
    ''' named in the attribute.
    ''' </summary>
    <ComponentModel.Browsable(True), _
            ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))> _
        Public Overrides Property ExercisesPerRow() As String = "Auto"
    ''' <summary>
    ''' The two display strings give the radio buttons built in GetProperties, and their count sets
    ''' that property's row height.
    ''' </summary>
    <ComponentModel.Browsable(True), _
            PropertyValueDisplayedAs("Identify Points", "Plot Points")> _
        Public Property Task() As PlotLinesTaskEnumeration = PlotLinesTaskEnumeration.IdentifyPoints
    ''' <summary>
    ''' The value is passed unchanged to each exercise's RefreshStructureFormat as the maximum grid
    ''' size; the property grid comment gives the unit as hundredths of an inch.
    ''' </summary>
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
        Public Property GridSize() As Integer = 300
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)> _
        Public Property NumberOfPoints() As Integer = 6
    ''' <summary>
    ''' Sets both the largest value drawn on each axis and the axis maximum of every value set in
    ''' GenerateNewData, so changing it only affects new data.
    ''' </summary>
    <ComponentModel.Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 5, 10)> _
    Public Property QuadrantPoints() As Integer = 7

    ''' <summary>
    ''' The text form of GridFont that the property grid edits; it is kept in step with _gridFont by
    ''' the two setters below.
    ''' </summary>
    Private _editGridFont As String = String.Empty
    Public Property EditGridFont() As String
        Get
            Return _editGridFont
        End Get
        Set(ByVal value As String)
            ' If the text is unchanged, the setter exits and the current font is kept.
            If EditGridFont = value Then Exit Property
            ' A string that parses replaces both the text and the font, so a font set through
            ' GridFont is also replaced by the one parsed from its own description.
            Dim fontx As Font = FontUtilities.GetFontFromPropertyString(value)
            If fontx IsNot Nothing Then
                _editGridFont = value
                _gridFont = fontx
            ElseIf _gridFont IsNot Nothing Then
                ' A string that cannot be parsed is dropped, and the text goes back to a
                ' description of the current font. For a 10-point bold font this is "<name>, 10,
                ' Bold".
                _editGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                _editGridFont = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' The font passed to the exercises for grid labels; it can be Nothing, in which case
    ''' EditGridFont becomes empty.
    ''' </summary>
    Private _gridFont As Font
    <ComponentModel.Browsable(True)> _
    Public Property GridFont() As Font
        Get
            Return _gridFont
        End Get
        Set(ByVal value As Font)
            _gridFont = value
            If _gridFont IsNot Nothing Then
                ' This goes through the EditGridFont setter, so the text and the font stay in
                ' agreement.
                EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                EditGridFont = String.Empty
            End If
        End Set
    End Property
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 1, 6)> _
        Public Property TableColumns() As Integer = 3
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 0, 50)> _
        Public Property TableRowSpacing() As Integer = 25
    <ComponentModel.Browsable(True), _
            PropertyValueDisplayedAs("", "")> _
        Public Property ShowAxes() As Boolean = True
    <ComponentModel.Browsable(True), _
           PropertyValueDisplayedAs("", "")> _
       Public Property ShowAxesLabels() As Boolean = True
    <ComponentModel.Browsable(True), _
            ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), _
            ForceEditor()> _
        Public Property GridFontColor() As Color = Color.DimGray
    <ComponentModel.Browsable(True), _
            ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), _
            ForceEditor()> _
        Public Property GridLineColor() As Color = Color.Silver
    <ComponentModel.Browsable(True), _
            ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), _
            ForceEditor()> _
        Public Property AxesLineColor() As Color = Color.DimGray
#End Region

#Region " Generic Methods "

    ''' <summary>
    ''' Appends this set's properties between the base class's initial and final groups;
    ''' GetFinalProperties must run last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim pEnum As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim cEnum As PropertyEnumerator
        Dim pEnum2 As PropertyEnumerator

        cEnum = propGrid.AppendProperty(pEnum, 3, "Task", Me, "Task", "")
        cEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        cEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' There is one row per displayed value, two here, so each radio button gets its own line.
        cEnum.Property.HeightMultiplier = cEnum.Property.Value.GetDisplayedValues().Length
        cEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        cEnum.Property.Comment = "Sets the exercise task: identify the points drawn on the grid, or plot the points given in the table."

        cEnum = propGrid.AppendProperty(pEnum, 4, "Number of Points", Me, "NumberOfPoints", "")
        cEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        cEnum.Property.Comment = "Sets the number of coordinate points in each exercise. Valid values: 1 - 12."
        ' NumberOfPoints and QuadrantPoints are tagged ExerciseSetGenerate because GenerateNewData
        ' reads them. The display settings are tagged Refresh because only RefreshExerciseFormat
        ' reads them.
        cEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        cEnum = propGrid.AppendSubCategory(pEnum, 1, "Grid")
        pEnum2 = propGrid.AppendProperty(cEnum, 4, "Axis Points in Quadrant", Me, "QuadrantPoints", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' The wording depends on the quadrant mode: "each" for four quadrants, "the" for a single
        ' one.
        pEnum2.Property.Comment = "Sets the number of x and y axis points in " & If(_fourQuadrants, "each", "the") & " quadrant. Valid values: 5 - 10."
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum2 = propGrid.AppendProperty(cEnum, 5, "Maximum Grid Size", Me, "GridSize", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum2.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 - 800."
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        pEnum2 = propGrid.AppendProperty(cEnum, 2, "Show Axes Numbering", Me, "ShowAxes", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum2.Property.Value.Look = New PropertyCheckboxLook
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "Determines whether the axes numbering is shown on the grid."

        pEnum2 = propGrid.AppendProperty(cEnum, 2, "Show Axes Labels", Me, "ShowAxesLabels", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum2.Property.Value.Look = New PropertyCheckboxLook
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "Determines whether labels for the x/y axes are shown on the grid."

        ' The grid edits the font as text through EditGridFont, which keeps GridFont in step.
        pEnum2 = propGrid.AppendProperty(cEnum, 12, "Grid Labels Font", Me, "EditGridFont", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        pEnum2 = propGrid.AppendProperty(cEnum, 1, "Grid Numbering Color", Me, "GridFontColor", "")
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "The color used to display the grid font for axes numbering and labels. Press the ellipsis button to display the color selection dialog."

        pEnum2 = propGrid.AppendProperty(cEnum, 1, "Grid Line Color", Me, "GridLineColor", "")
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "The color used to display the grid lines. Press the ellipsis button to display the color selection dialog."

        pEnum2 = propGrid.AppendProperty(cEnum, 1, "Axes Line Color", Me, "AxesLineColor", "")
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "The color used to display the axes lines. Press the ellipsis button to display the color selection dialog."

        cEnum = propGrid.AppendSubCategory(pEnum, 1, "Point Identity Table")
        pEnum2 = propGrid.AppendProperty(cEnum, 4, "Number of Columns", Me, "TableColumns", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum2.Property.Comment = "Sets the number of columns in the point identity table. Valid values: 1 - 6."
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        pEnum2 = propGrid.AppendProperty(cEnum, 5, "Row Spacing", Me, "TableRowSpacing", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        pEnum2.Property.Comment = "Sets the spacing between table rows in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 50."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' fourQuadrants is fixed for the object's lifetime and decides the lowest value
    ''' GenerateNewData can draw.
    ''' </summary>
    Protected Sub New(ByVal elementName As String, ByVal name As String, ByVal fourQuadrants As Boolean)
        Me.ElementName = elementName
        Me.Name = name
        _fourQuadrants = fourQuadrants
        XmlNamespace = "http://www.zallalor.example"
        Instructions.Text = "Write the coordinates of each point."
        HasAnswerBank = False
        NumberOfExercises = 2
        ' This is assigned through the GridFont property so that EditGridFont gets its matching
        ' text from the start.
        GridFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)
    End Sub

    ''' <summary>A file with no value sets gets new ones when it is opened.</summary>
    Protected Overrides Sub ApplyOptions(ByVal drawAgain As Boolean)
        ' A redraw never regenerates. Only a load that finds no value sets creates them, so saved
        ' points are otherwise kept.
        If Not drawAgain AndAlso ValueSets.Count = 0 Then GenerateNewData()
    End Sub

#End Region

#Region " Generate Methods "

    ''' <summary>
    ''' Draws NumberOfPoints different whole-number points from -QuadrantPoints (or 0 on a single
    ''' quadrant) to QuadrantPoints on each axis for every exercise.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Random.Next excludes its upper bound, hence QuadrantPoints + 1 below. With
        ' QuadrantPoints 7, four quadrants give -7 to 7 on each axis (225 points), and a single
        ' quadrant gives 0 to 7 (64 points). Both exceed the 12-point maximum, so the loop below
        ' always ends.
        Dim lowest As Integer = If(_fourQuadrants, -QuadrantPoints, 0)
        ValueSets.Clear()
        For i As Integer = 0 To NumberOfExercises - 1
            ' The value set and coordinate are held As Object, so XAxisMaxValue, Coordinates and
            ' the coordinate fields are resolved late-bound at run time. A type lacking any of
            ' them fails there, not at compile time.
            Dim valueSet As Object = New TValueSet
            valueSet.XAxisMaxValue = QuadrantPoints
            valueSet.YAxisMaxValue = QuadrantPoints
            Dim drawn As New List(Of Point)
            Do While drawn.Count < NumberOfPoints
                Dim point As New Point(MyRandom.Next(lowest, QuadrantPoints + 1), MyRandom.Next(lowest, QuadrantPoints + 1))
                ' A repeated point is discarded and the loop draws again, so every exercise has
                ' NumberOfPoints distinct points.
                If Not drawn.Contains(point) Then
                    drawn.Add(point)
                    Dim coordinate As Object = New TCoordinate
                    coordinate.CoordinateX = point.X
                    coordinate.CoordinateY = point.Y
                    valueSet.Coordinates.Add(coordinate)
                End If
            Loop
            ValueSets.Add(valueSet)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal valueSet As TValueSet) As TExercise
        ' The solution texts are set before the exercise is built from the value set, so the
        ' exercise sees them.
        CObj(valueSet).CalculateSolution()
        ' The exercise type needs a public constructor taking the value set; Activator throws if
        ' none matches.
        Return CType(Activator.CreateInstance(GetType(TExercise), valueSet), TExercise)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As TExercise)
        ' This call is late-bound, so its argument order must match the exercise's
        ' RefreshStructureFormat exactly; a mismatch fails only at run time. Task is passed as an
        ' enumeration value to a method that can take it as an integer.
        CObj(exercise).RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
                                              GridSize, ShowAxes, Task, TableRowSpacing, TableColumns, _
                                              GridFont, GridLineColor, AxesLineColor, GridFontColor, ShowAxesLabels)
    End Sub

#End Region

#Region " Font and Color Changes "
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As Font)
        MyBase.ApplyFontChange(applyChangeTo, newFont)
        ' The base class applies the general change first. Only the GridLabels option reaches this
        ' set's own grid font.
        If applyChangeTo = Enumerations.FontChangeEnumeration.GridLabels Then GridFont = FontUtilities.GetFontClone(newFont)
    End Sub

    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = Enumerations.ColorChangeEnumeration.GridLabels Then GridFontColor = newColor
        ' A grid-line colour change is applied to both the grid lines and the axes lines.
        If applyChangeTo = Enumerations.ColorChangeEnumeration.GridLines Then
            GridLineColor = newColor
            AxesLineColor = newColor
        End If
    End Sub
#End Region

#Region " Other Methods "
    ''' <summary>
    ''' Returns True only when the dialog is confirmed, after storing the chosen font. The form is
    ''' disposed on both paths.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using form As New FormFontDialog
        form.HideColorOption = True
        form.MyFont = GridFont
        If form.ShowDialog = DialogResult.OK Then
            ' Assigning through GridFont also refreshes EditGridFont's text.
            GridFont = form.MyFont
            Return True
        End If
        Return False
        End Using
    End Function

#End Region

End Class
End Namespace
