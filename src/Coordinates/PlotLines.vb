' Builds coordinate-grid exercises, each a straight line y = slope · x + intercept whose
' whole-number points lie inside a square grid running from -QuadrantPoints to +QuadrantPoints.
' GenerateNewData picks random slopes and intercepts and keeps lines that give the requested
' number of points and differ from earlier ones, storing one value set per exercise.
' CreateExercises turns each value set into an exercise item, CreateStructure builds it, and
' RefreshStructure applies the grid, font, color and table settings. Value sets and items share
' one index, so both lists must stay in step, as Shuffle keeps them. The settings are shown in a
' property grid and written to and read from XML together with the value sets.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Coordinates
Public Class PlotLines
    Inherits DocData.ExerciseSet

#Region " Member Variables "
    ''' <summary>
    ''' Holds one value set per exercise, in the same order as Items. CreateExercises builds Items
    ''' from it by position, and Shuffle reorders both lists with the same permutation.
    ''' </summary>
    Private m_valueSets As New TCollection(Of PlotLinesValueSet)
#End Region

#Region " Properties "
    <ComponentModel.Browsable(True), _
            ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))> _
        Public Overrides Property ExercisesPerRow() As String = "Auto"
    <ComponentModel.Browsable(True), _
            PropertyValueDisplayedAs("Identify Points", "Plot Points")> _
        Public Property Task() As PlotLinesTaskEnumeration = PlotLinesTaskEnumeration.PlotPoints
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
        Public Property GridSize() As Integer = 300
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 2, 6)> _
        Public Property NumberOfPoints() As Integer = 4

    ''' <summary>
    ''' Holds the text form of _gridFont shown in the property grid. The EditGridFont and GridFont
    ''' setters keep the two in step.
    ''' </summary>
    Private _editGridFont As String = String.Empty
    Public Property EditGridFont() As String
        Get
            Return _editGridFont
        End Get
        Set(ByVal value As String)
            ' Returns early so an unchanged string is not parsed again.
            If EditGridFont = value Then Exit Property
            Dim fontx As Font = FontUtilities.GetFontFromPropertyString(value)
            If fontx IsNot Nothing Then
                _editGridFont = value
                _gridFont = fontx
            Else
                ' An unparseable string is not stored. The text is rebuilt as "name, size, style"
                ' from the font still in use, so the grid keeps showing the active font.
                If _gridFont IsNot Nothing Then
                    _editGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
                Else
                    _editGridFont = String.Empty
                End If
            End If
        End Set
    End Property

    Private _gridFont As Font
    <ComponentModel.Browsable(True)> _
    Public Property GridFont() As Font
        Get
            Return _gridFont
        End Get
        Set(ByVal value As Font)
            _gridFont = value
            If _gridFont IsNot Nothing Then
                ' Goes through EditGridFont rather than the field, so when the built text parses,
                ' _gridFont is replaced by the font parsed from it.
                EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                EditGridFont = String.Empty
            End If
        End Set
    End Property
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 1, 6)> _
        Public Property TableColumns() As Integer = 2
    <ComponentModel.Browsable(True), _
            PropertyValidator(GetType(PropertyValidatorMinMax), 0, 50)> _
        Public Property TableRowSpacing() As Integer = 25
    <ComponentModel.Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 5, 10)> _
    Public Property QuadrantPoints() As Integer = 7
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
    ''' Appends this class's settings between the base class's initial and final entries. Each Tag
    ''' decides the follow-up on change: NumberOfPoints and QuadrantPoints feed GenerateNewData and
    ''' carry ExerciseSetGenerate, while the layout values that RefreshStructure passes to the
    ''' exercises carry Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim pEnum As PropertyEnumerator = Nothing
        Dim cEnum As PropertyEnumerator = Nothing
        Dim pEnum2 As PropertyEnumerator

        pEnum = GetInitialProperties(propGrid)

        cEnum = propGrid.AppendProperty(pEnum, 3, "Task", Me, "Task", "")
        cEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        cEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row tall enough for one radio button per displayed value, which is two here.
        cEnum.Property.HeightMultiplier = cEnum.Property.Value.GetDisplayedValues().Length
        cEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        cEnum.Property.Comment = "Sets the exercise task."

        cEnum = propGrid.AppendProperty(pEnum, 4, "Number of Points", Me, "NumberOfPoints", "")
        cEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        cEnum.Property.Comment = "Sets the maximum number of coordinate points displayed. Valid values: 2 - 6. Note that depending on line slope and number of points displayed in the axes it is sometimes not possible to show more than two points."
        cEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        cEnum = propGrid.AppendSubCategory(pEnum, 1, "Grid")
        pEnum2 = propGrid.AppendProperty(cEnum, 4, "Axis Points in Quadrant", Me, "QuadrantPoints", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum2.Property.Comment = "Sets the number of x and y axis points in each quadrant. Valid values: 5 - 10."
        pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum2 = propGrid.AppendProperty(cEnum, 5, "Maximum Grid Size", Me, "GridSize", "")
        pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum2.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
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
    ''' Sets defaults for a new set. GridFont is assigned through its property, from a clone of the
    ''' document's grid-label font, so EditGridFont receives the matching text.
    ''' </summary>
    Public Sub New()
        ElementName = "Coordinates.PlotLines"
        Name = "Plot Lines"
        Instructions.Text = "Plot and draw the lines."
        HasAnswerBank = False
        NumberOfExercises = 4
        '--set class-level font info
        GridFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)
    End Sub

    ''' <summary>
    ''' Runs its steps in order: new value sets feed CreateExercises, CreateStructure then builds
    ''' those items, and the base call runs last on the finished items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after a document has been read. Only the first value set is checked: if its coordinate
    ''' list is empty, all data is regenerated; otherwise the saved coordinates are reused, and the
    ''' items are rebuilt and formatted from them.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        If m_valueSets(0).Coordinates.Count = 0 Then
            GenerateNewData()
        End If
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region " Generate Methods "

    ''' <summary>
    ''' Runs two loops for each exercise. The outer loop makes up to 21 attempts to avoid
    ''' duplicates, and the inner loop tries up to 21 random slope/intercept pairs looking for
    ''' exactly NumberOfPoints whole-number points. If the 21st outer attempt is still a duplicate,
    ''' it is kept and counted in DuplicateCount, which turns on ShowDuplicates.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Esegue la generazione delle coordinate
        m_valueSets.Clear()
        DuplicateCount = 0
        Dim valueSet As PlotLinesValueSet
        Dim coordinate As PlotLinesCoordinate = Nothing
        Dim coordinates As TCollection(Of PlotLinesCoordinate) = Nothing
        Dim xMin, yMin As Integer
        Dim i As Integer
        For i = 0 To NumberOfExercises - 1
            valueSet = New PlotLinesValueSet
            xMin = -QuadrantPoints
            yMin = -QuadrantPoints
            Dim c, cc As Integer
            ' Get # of coordinates based on slope and intercept
            For c = 0 To 20
                For cc = 0 To 20
                    'Genera la coppia di valori x e y
                    valueSet.Slope = GetSlope()
                    valueSet.Intercept = MyRandom.Next(yMin, QuadrantPoints + 1)
                    'x:  Piazzamento di una funzione lineare y = slope * x + intercept
                    'in modo che abbia almeno numberofpoints coordinate all'interno
                    'degli assi
                    coordinates = GetPlottedCoordinates(xMin, QuadrantPoints, yMin, QuadrantPoints, NumberOfPoints, valueSet.Slope, valueSet.Intercept)
                    If coordinates.Count = NumberOfPoints Then Exit For
                Next
                ' Is assigned whether or not the inner loop hit NumberOfPoints exactly, so the
                ' last pair's shorter point list can be stored.
                valueSet.Coordinates = coordinates

                'Evita i duplicati
                If Not IsDuplicate(valueSet) Then Exit For
                ' Is reached only for a duplicate. On the final attempt the loop ends with that
                ' duplicate kept, so it is counted here.
                If c = 20 Then DuplicateCount += 1
            Next
            ' Gives both axes the same maximum, so the grid is square.
            valueSet.XAxisMaxValue = QuadrantPoints
            valueSet.YAxisMaxValue = QuadrantPoints
            m_valueSets.Add(valueSet)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Builds the 13 values -3, -2.5, ..., 2.5, 3 by adding 0.5 each pass starting from -3, then
    ''' returns one at random. Zero is included, so horizontal lines can occur; vertical lines
    ''' cannot.
    ''' </summary>
    Private Function GetSlope() As Single
        'Generate a random slope
        Dim possibleSlopes As New ArrayList
        Dim s As Single = -3
        For i As Integer = 0 To 12
            possibleSlopes.Add(s)
            s = s + 1 / 2
        Next
        Return CSng(possibleSlopes(MyRandom.Next(possibleSlopes.Count)))
    End Function

    ''' <summary>
    ''' Walks the line at half-unit x steps inside the box, then keeps up to numberOfCoordinates
    ''' points whose x and y are both whole numbers. Stopping at the first point outside the box
    ''' loses nothing, because a straight line that leaves the box as x moves away from 0 never
    ''' returns. Example: slope 2, intercept 1, box ±7 yields (0,1), (1,3), (2,5), (3,7) rightward
    ''' and (-1,-1), (-2,-3), (-3,-5), (-4,-7) leftward, so 4 of these 8 are returned.
    ''' </summary>
    Private Function GetPlottedCoordinates(ByVal xMin As Integer, ByVal xMax As Integer, _
                                            ByVal yMin As Integer, ByVal yMax As Integer, _
                                            ByVal numberOfCoordinates As Integer, _
                                            ByVal slope As Single, ByVal intercept As Integer) As TCollection(Of PlotLinesCoordinate)
        'Sets the coordinates of the PlotLine
        Dim coordinates As New TCollection(Of PlotLinesCoordinate)
        Dim coordinate As PlotLinesCoordinate = Nothing
        Dim xVal, yVal As Single
        Dim xValOrig As Single = 0
        Dim i As Integer
        ' Uses 21 half-steps to cover x = 0 to 10, the largest xMax the QuadrantPoints range
        ' allows.
        For i = 0 To 20
            xVal = xValOrig
            yVal = (slope * xValOrig) + intercept
            ' Ends the walk at the first out-of-range point: x out of range or y above yMax exits
            ' through the outer Else, and y below yMin through the inner one.
            If xVal <= xMax AndAlso xVal >= xMin AndAlso yVal <= yMax Then
                If yVal >= yMin Then
                    coordinate = New PlotLinesCoordinate
                    coordinate.CoordinateX = xVal
                    coordinate.CoordinateY = yVal
                    coordinates.Add(coordinate)
                    xValOrig += 1 / 2
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next
        ' Starts the leftward walk at x = -1. Skipping x = -0.5 changes nothing, since fractional
        ' x values are dropped below.
        xValOrig = -1
        For i = 0 To 20
            xVal = xValOrig
            yVal = (slope * xValOrig) + intercept
            If xVal <= xMax AndAlso xVal >= xMin AndAlso yVal <= yMax Then
                If yVal >= yMin Then
                    coordinate = New PlotLinesCoordinate
                    coordinate.CoordinateX = xVal
                    coordinate.CoordinateY = yVal
                    coordinates.Add(coordinate)
                    xValOrig -= 1 / 2
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next
        Dim randomCoordinates As New TCollection(Of PlotLinesCoordinate)
        ' Visits points in the order given by GetRandomIndexArray, so which whole-number points
        ' are kept varies. Fewer than numberOfCoordinates come back when the line has too few,
        ' e.g. slope 3, intercept 0, box ±7 has only 5: x = -2 to 2.
        Dim indexArray As ArrayList = GetRandomIndexArray(coordinates.Count, coordinates.Count)
        Dim j As Integer
        For i = 0 To coordinates.Count - 1
            j = CInt(indexArray(i))
            If Not IsFractional(coordinates(j).CoordinateX) AndAlso Not IsFractional(coordinates(j).CoordinateY) Then
                randomCoordinates.Add(coordinates(j))
                If randomCoordinates.Count = numberOfCoordinates Then Exit For
            End If
        Next
        Return randomCoordinates
    End Function

    ''' <summary>
    ''' Compares against the sets already added in this run. A match needs the same count and equal
    ''' x and y at every position, so the check is order-sensitive: the same points in another order
    ''' do not match.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As PlotLinesValueSet) As Boolean
        Dim i As Integer
        For i = 0 To m_valueSets.Count - 1
            If m_valueSets(i).Coordinates.Count = valueSet.Coordinates.Count Then
                Dim j As Integer
                Dim allMatch As Boolean = True
                For j = 0 To m_valueSets(i).Coordinates.Count - 1
                    If Not (m_valueSets(i).Coordinates(j).CoordinateX = valueSet.Coordinates(j).CoordinateX AndAlso _
                            m_valueSets(i).Coordinates(j).CoordinateY = valueSet.Coordinates(j).CoordinateY) Then
                        allMatch = False
                        Exit For
                    End If
                Next
                If allMatch Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from m_valueSets. Each value set's solution is calculated before it is
    ''' wrapped, and ExerciseIndex records its position, which EditItem later uses to update the
    ''' answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim exercise As PlotLinesExercise
        For i As Integer = 0 To m_valueSets.Count - 1
            m_valueSets(i).CalculateSolution()
            exercise = New PlotLinesExercise(m_valueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As PlotLinesExercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Makes two passes. The first pushes the appearance, grid, table, font and numbering settings
    ''' into every exercise; only then does the second calculate dimensions and apply answer line
    ''' options, so sizes come from the new format.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As PlotLinesExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
                                            GridSize, _
                                            ShowAxes, _
                                            Task, _
                                            TableRowSpacing, TableColumns, _
                                            GridFont, _
                                            GridLineColor, AxesLineColor, GridFontColor, ShowAxesLabels)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As PlotLinesExercise In Items
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders m_valueSets and Items with one scrambled index list, keeping value set i paired
    ''' with item i. Clones go into temporary lists first because the originals are cleared before
    ''' refilling, and each is cloned again on the way back.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempList As New TCollection(Of PlotLinesValueSet)
        Dim tempItems As New Items.ItemCollection
        '--do the shuffle
        Dim scrambler As TCollection(Of Integer) = GetScrambledIntegers(m_valueSets.Count)
        Dim i As Integer
        For i = 0 To m_valueSets.Count - 1
            tempList.Add(CType(m_valueSets(scrambler(i)).Clone, PlotLinesValueSet))
            tempItems.Add(CType(Items(scrambler(i)).Clone, Items.Exercise))
        Next
        '--reorder the original collection
        m_valueSets.Clear()
        Items.Clear()
        For Each valueSet As PlotLinesValueSet In tempList
            m_valueSets.Add(CType(valueSet.Clone, PlotLinesValueSet))
        Next
        For Each exercise As Items.Exercise In tempItems
            Items.Add(CType(exercise.Clone, Items.Exercise))
        Next
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Leaves the base class to handle its own targets. Only the GridLabels target changes GridFont
    ''' here, using a clone of newFont rather than the caller's object.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As Font)
        MyBase.ApplyFontChange(applyChangeTo, newFont)
        If applyChangeTo = Enumerations.FontChangeEnumeration.GridLabels Then GridFont = FontUtilities.GetFontClone(newFont)
    End Sub

    ''' <summary>
    ''' Sets both grid and axes line colors for GridLines, so the two become equal. GridLabels
    ''' changes only the numbering color.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = Enumerations.ColorChangeEnumeration.GridLabels Then GridFontColor = newColor
        If applyChangeTo = Enumerations.ColorChangeEnumeration.GridLines Then
            GridLineColor = newColor
            AxesLineColor = newColor
        End If
    End Sub
#End Region

#Region " Read and Write "

    ''' <summary>
    ''' Writes the General property group, then the base data, then a ValueSets element with one
    ''' child per value set in the current order. ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.example")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.example")
        For Each valueSet As PlotLinesValueSet In m_valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()


        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, without value sets, so options can be stored apart from exercise
    ''' data; ReadOptions reads them back.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)


        Return writer
    End Function

    ''' <summary>
    ''' Reads in the order WriteElement wrote. The first ValueSets descendant is located, and each
    ''' of its child elements becomes a new value set appended to m_valueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        Dim descendantiterator As System.Xml.XPath.XPathNodeIterator
        Dim childiterator As System.Xml.XPath.XPathNodeIterator


        descendantiterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.example", True)
        descendantiterator.MoveNext()
        childiterator = descendantiterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If childiterator.Count > 0 Then
            'ValueSets exist
            Dim valueSet As PlotLinesValueSet
            Do While childiterator.MoveNext()
                valueSet = New PlotLinesValueSet
                ' Gives each value set an iterator over its own child elements.
                descendantiterator = childiterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                valueSet.ReadXml(descendantiterator)
                m_valueSets.Add(valueSet)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " Other Methods "
    ''' <summary>
    ''' Returns True only when the item is a PlotLinesExercise whose Edit reports a change. The
    ''' answer bank entry at that exercise's index is then replaced with its new formatted solution.
    ''' Null or other items go to unableToComply and return False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then GoTo unableToComply
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As PlotLinesExercise = TryCast(item, PlotLinesExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
unableToComply:
        Return False
    End Function

    ''' <summary>
    ''' Shows the font dialog without a color option. On OK the chosen font is assigned through
    ''' GridFont, so EditGridFont is updated as well.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Dim form As New FormFontDialog
        form.HideColorOption = True
        form.MyFont = GridFont
        If form.ShowDialog = DialogResult.OK Then
            GridFont = form.MyFont
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Starts from MemberwiseClone, which leaves the copy sharing m_valueSets. Assigning the result
    ''' of m_valueSets.Clone gives the copy its own collection instead of that shared reference.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As PlotLines = CType(Me.MemberwiseClone, PlotLines)
        copy = CType(MyBase.Clone(copy), PlotLines)

        copy.m_valueSets = CType(m_valueSets.Clone, TCollection(Of PlotLinesValueSet))

        Return copy
    End Function


#End Region

End Class
End Namespace
