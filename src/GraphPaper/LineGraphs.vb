' Defines a graph-paper exercise set whose user-editable settings (grid size, scales, line style
' and color) are shown in a SmartPropertyGrid, saved to XML, and passed down to LineGraphsExercise
' items that each wrap one LineGraph. Building happens in two stages. CreateExercises replaces the
' Items collection with NumberOfExercises fresh exercises, and CreateStructure then builds each
' graph's grid from Columns and Rows. RefreshStructure passes the formatting settings and the
' numbering font to every exercise, and only after that recomputes their dimensions.
' ExerciseSetGenerate and SetupAfterOpen run these stages in that order, while Refresh reruns only
' RefreshStructure, so a grid-size change reaches existing graphs only after CreateStructure runs
' again.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MakeALineGraph

Namespace GraphPaper

    ''' <summary>
    ''' An exercise set whose state is the settings fields below; the exercises in Items are
    ''' recreated from those settings rather than kept as data of their own.
    ''' </summary>
    Public Class LineGraphs
        Inherits ZallaLor.MathResourceStudio6.DocData.ExerciseSet

#Region "Class Member Declarations"
        ''' <summary>
        ''' Grid dimensions handed to LineGraph.Build through CreateStructure; the defaults give a
        ''' 10 by 10 grid, inside the 2 to 40 range declared for the property grid.
        ''' </summary>
        Private _columns As Integer = 10
        Private _rows As Integer = 10
        Private _mirrorScale As Boolean
        ''' <summary>
        ''' Handed to every graph by RefreshStructure; the default of 300 lies inside the 200 to 800
        ''' range declared on GraphSize.
        ''' </summary>
        Private _graphSize As Integer = 300
        Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid

        ''' <summary>
        ''' The horizontal (X) and vertical (Y) groups mirror each other field for field, and
        ''' RefreshStructure passes them to the graphs in that order, all X values before all Y
        ''' values.
        ''' </summary>
        Private _xVisible As Boolean = True
        Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        ''' <summary>
        ''' The start defaults to 0 and the increment to 1; the grid allows -999 to 999 for the
        ''' start and 1 to 999 for the increment, so an increment edited through the grid is never
        ''' zero or negative.
        ''' </summary>
        Private _xStartPoint As Integer
        Private _xIncrement As Integer = 1

        Private _yVisible As Boolean = True
        Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
        Private _yStartPoint As Integer
        Private _yIncrement As Integer = 1

        ''' <summary>
        ''' Unlike the other settings, this one is also set by ApplyColorChange and carries the
        ''' Refresh tag instead of ExerciseSetGenerate in the grid.
        ''' </summary>
        Private _graphLineColor As Color = Color.Black
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' The 2 to 40 range is enforced only by the SmartPropertyGrid validator; the setter stores
        ''' any value, so code that assigns Columns directly is not held to it.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(value As Integer)
                _columns = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(value As Integer)
                _rows = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property MirrorScale() As Boolean
            Get
                Return _mirrorScale
            End Get
            Set(value As Boolean)
                _mirrorScale = value
            End Set
        End Property

        ''' <summary>
        ''' The validator range here is repeated in the Comment text that GetProperties attaches to
        ''' this row, so a change to one needs the same change in the other.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
        Public Property GraphSize() As Integer
            Get
                Return _graphSize
            End Get
            Set(value As Integer)
                _graphSize = value
            End Set
        End Property

        ''' <summary>
        ''' The display strings label the enumeration's values in order for the radio buttons, and
        ''' GetProperties sizes the row from the length of this array.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"Solid", "Dots"})>
        Public Property GraphLineStyle() As GraphingLineStyleEnumeration
            Get
                Return _graphLineStyle
            End Get
            Set(value As GraphingLineStyleEnumeration)
                _graphLineStyle = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(value As Boolean)
                _xVisible = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"Numeric", "Alphabetic"})>
        Public Property XStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(value As GraphingCoordinateStyleEnumeration)
                _xStyle = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"Ascending", "Descending"})>
        Public Property XOrder() As GraphingOrderEnumeration
            Get
                Return _xOrder
            End Get
            Set(value As GraphingOrderEnumeration)
                _xOrder = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property XStartPoint() As Integer
            Get
                Return _xStartPoint
            End Get
            Set(value As Integer)
                _xStartPoint = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
        Public Property XIncrement() As Integer
            Get
                Return _xIncrement
            End Get
            Set(value As Integer)
                _xIncrement = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(value As Boolean)
                _yVisible = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"Numeric", "Alphabetic"})>
        Public Property YStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _yStyle
            End Get
            Set(value As GraphingCoordinateStyleEnumeration)
                _yStyle = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValueDisplayedAs(New String() {"Ascending", "Descending"})>
        Public Property YOrder() As GraphingOrderEnumeration
            Get
                Return _yOrder
            End Get
            Set(value As GraphingOrderEnumeration)
                _yOrder = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property YStartPoint() As Integer
            Get
                Return _yStartPoint
            End Get
            Set(value As Integer)
                _yStartPoint = value
            End Set
        End Property

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
        Public Property YIncrement() As Integer
            Get
                Return _yIncrement
            End Get
            Set(value As Integer)
                _yIncrement = value
            End Set
        End Property

        ''' <summary>
        ''' The custom color editor is forced so the grid offers the ellipsis button; the chosen
        ''' color reaches the graphs only through RefreshStructure.
        ''' </summary>
        <Browsable(True)>
        <Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor()>
        Public Property GraphLineColor() As Color
            Get
                Return _graphLineColor
            End Get
            Set(value As Color)
                _graphLineColor = value
            End Set
        End Property
#End Region

#Region "Property Grid Methods"
        ''' <summary>
        ''' Builds the grid page. GetInitialProperties2 supplies the category these rows go into,
        ''' and each AppendProperty binds a row to this object through the property name string.
        ''' GetFinalProperties then appends the base class's trailing rows. The name strings must
        ''' match the property names exactly, so renaming a property means updating its string here.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                ' The grid is required because every row below is appended to it.
                Throw New ArgumentNullException(NameOf(propGrid))
            End If
            Dim excludeFromGeneralCategory As PropertyEnumerator = Nothing
            Dim propertyInfo As PropertyEnumerator = Nothing
            Dim mainCategory As PropertyEnumerator = Nothing
            Dim subCategory As PropertyEnumerator = Nothing

            excludeFromGeneralCategory = GetInitialProperties2(propGrid)

            mainCategory = excludeFromGeneralCategory
            propertyInfo = propGrid.AppendProperty(mainCategory, 4, "Columns", Me, "Columns", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' This text appears as the row's help and repeats the validator range, so both change
            ' together.
            propertyInfo.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo = propGrid.AppendProperty(mainCategory, 4, "Rows", Me, "Rows", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propertyInfo.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo = propGrid.AppendProperty(mainCategory, 2, "Mirror Scale", Me, "MirrorScale", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyInfo.Property.Value.Look = New PropertyCheckboxLook()
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."
            propertyInfo = propGrid.AppendProperty(mainCategory, 5, "Graph Size", Me, "GraphSize", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propertyInfo.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propertyInfo = propGrid.AppendProperty(mainCategory, 3, "Line Style", Me, "GraphLineStyle", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyInfo.Property.Value.Look = New PropertyRadioButtonLook()
            ' Makes the row tall enough for one radio button per displayed value; with {"Solid",
            ' "Dots"} the length is 2, so the row is twice the normal height.
            propertyInfo.Property.HeightMultiplier = propertyInfo.Property.Value.GetDisplayedValues().Length
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Sets the graph line style."

            ' This is the only row tagged Refresh rather than ExerciseSetGenerate, and no feel is
            ' registered here, so the row relies on the Editor attribute of GraphLineColor.
            propertyInfo = propGrid.AppendProperty(mainCategory, 1, "Graph Line Color", Me, "GraphLineColor", "")
            propertyInfo.Property.Tag = PropertyTagEnumeration.Refresh
            propertyInfo.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

            ' Both subcategories hang off the same main category, and the X and Y rows that follow
            ' differ only in the bound property names and the help text.
            subCategory = propGrid.AppendSubCategory(mainCategory, 1, "Horizontal Scale")
            propertyInfo = propGrid.AppendProperty(subCategory, 2, "Visible", Me, "XVisible", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyInfo.Property.Value.Look = New PropertyCheckboxLook()
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Determines whether the horizontal scale is visible on the graph."
            propertyInfo = propGrid.AppendProperty(subCategory, 3, "Style", Me, "XStyle", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyInfo.Property.Value.Look = New PropertyRadioButtonLook()
            propertyInfo.Property.HeightMultiplier = propertyInfo.Property.Value.GetDisplayedValues().Length
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Sets the style for the horizontal scale."
            propertyInfo = propGrid.AppendProperty(subCategory, 3, "Order", Me, "XOrder", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyInfo.Property.Value.Look = New PropertyRadioButtonLook()
            propertyInfo.Property.HeightMultiplier = propertyInfo.Property.Value.GetDisplayedValues().Length
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Sets the horizontal scale order."
            propertyInfo = propGrid.AppendProperty(subCategory, 5, "Start Point", Me, "XStartPoint", "")
            propertyInfo.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo = propGrid.AppendProperty(subCategory, 5, "Increment", Me, "XIncrement", "")
            propertyInfo.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subCategory = propGrid.AppendSubCategory(mainCategory, 1, "Vertical Scale")
            propertyInfo = propGrid.AppendProperty(subCategory, 2, "Visible", Me, "YVisible", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyInfo.Property.Value.Look = New PropertyCheckboxLook()
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Determines whether the vertical scale is visible on the graph."
            propertyInfo = propGrid.AppendProperty(subCategory, 3, "Style", Me, "YStyle", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyInfo.Property.Value.Look = New PropertyRadioButtonLook()
            propertyInfo.Property.HeightMultiplier = propertyInfo.Property.Value.GetDisplayedValues().Length
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Sets the style for the vertical scale."
            propertyInfo = propGrid.AppendProperty(subCategory, 3, "Order", Me, "YOrder", "")
            propertyInfo.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyInfo.Property.Value.Look = New PropertyRadioButtonLook()
            propertyInfo.Property.HeightMultiplier = propertyInfo.Property.Value.GetDisplayedValues().Length
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo.Property.Comment = "Sets the vertical scale order."
            propertyInfo = propGrid.AppendProperty(subCategory, 5, "Start Point", Me, "YStartPoint", "")
            propertyInfo.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyInfo = propGrid.AppendProperty(subCategory, 5, "Increment", Me, "YIncrement", "")
            propertyInfo.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            propertyInfo.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            ' Called last so the rows the base class supplies appear after this set's own rows.
            GetFinalProperties(propGrid)
        End Sub
#End Region

#Region "Constructor"
        ''' <summary>
        ''' ElementName becomes the element name that WriteElement writes. HasAnswerBank is turned
        ''' off, which matches AcquireFormattedSolution returning Nothing.
        ''' </summary>
        Public Sub New()

            ElementName = "GraphPaper.LineGraphs"
            Name = "Line Graphs"

            Instructions.Text = My.Resources.Resources.InstructionsCompleteGraph
            HasAnswerBank = False

            ' The default count used by CreateExercises, so a new set holds two graphs.
            NumberOfExercises = 2
        End Sub
#End Region

#Region "Create the Exercise Set"
        ''' <summary>
        ''' Exercises are replaced before the structure is built, because CreateStructure iterates
        ''' whatever Items holds at that moment; unlike SetupAfterOpen, RefreshStructure is not
        ''' called here.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Creates the exercise set objects necessary to represent the data elements in the
        ''' .NET framework and sets up the structure of the exercise set (this method is
        ''' called after the exercise set is loaded into memory).
        ''' </summary>
        ''' <param name="width">This parameter is not needed to construct this exercise set 
        ''' and is included only because the base class function is overloaded.</param>
        ''' <remarks></remarks>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            ' The exercises are recreated from the loaded settings, then built and formatted
            ' before the base setup runs; width is only passed on to the base.
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)

        End Sub
#End Region

#Region "Refresh the Exercise Set (without changing the data)"
        ''' <summary>
        ''' The base refresh runs first, then the current settings are applied again to the existing
        ''' graphs; the grids are not rebuilt, so a changed Columns or Rows also needs
        ''' CreateStructure.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub
#End Region

#Region "Update the Exercise Set (when adding or deleting an exercise)"
        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region "Generate New Data"
        Public Overrides Sub GenerateNewData()
        End Sub
#End Region

#Region "Methods to Create and Refresh the Exercises (and their children) in the Items Collection"
        ''' <summary>
        ''' Discards every existing exercise and adds NumberOfExercises new ones, indexed 0 to N
        ''' minus 1; when NumberOfExercises is 0 the loop runs zero times and Items is left empty.
        ''' Built graphs are lost as well, so CreateStructure and RefreshStructure must follow.
        ''' </summary>
        Public Sub CreateExercises()

            Dim exercise As ZallaLor.MathResourceStudio6.GraphPaper.LineGraphsExercise

            'remove all items from the Items collection
            Items.Clear()

            'insert items into the Items collection equal to the number of exercises needed
            For i As Integer = 0 To NumberOfExercises - 1
                exercise = New ZallaLor.MathResourceStudio6.GraphPaper.LineGraphsExercise
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' The For Each casts each item to LineGraphsExercise, so an item of any other type in
        ''' Items raises InvalidCastException.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As LineGraphsExercise In Items
                exercise.CreateStructure(Columns, Rows)
            Next
        End Sub

        ''' <summary>
        ''' Runs in two passes. Every exercise is formatted and numbered first, and only then are
        ''' dimensions computed, because CalculateDimensions reads Graph.Width, Graph.Height and
        ''' ExerciseNumberingAreaWidth as already set.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exercise As LineGraphsExercise In Items
                'Apply the formatitting before generating the data since the formatting applied is used
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor,
                                                MirrorScale, GraphSize, XVisible, XStyle, XOrder, XStartPoint, XIncrement, YVisible, YStyle, YOrder, YStartPoint, YIncrement, GraphLineStyle,
                                                GraphLineColor)
                ' Numbering uses its own font and color, separate from the Appearance settings
                ' given to the graph.
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As LineGraphsExercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub
#End Region

#Region "ApplyColorChange()"
        ''' <summary>
        ''' Change the color of the specified element in the exercise set
        ''' </summary>
        ''' <param name="applyChangeTo">Indicates the element to be changed</param>
        ''' <param name="newColor">Indicates the new color to use</param>
        ''' <remarks></remarks>
        Public Overrides Sub ApplyColorChange(applyChangeTo As Enumerations.ColorChangeEnumeration, newColor As Color)

            'Call the base class which changes the global color settings
            MyBase.ApplyColorChange(applyChangeTo, newColor)

            ' Only the GraphLines target changes this set's own setting. Nothing here pushes the
            ' color to the graphs, so it reaches them when RefreshStructure next runs.
            If applyChangeTo = Enumerations.ColorChangeEnumeration.GraphLines Then
                GraphLineColor = newColor
            End If

        End Sub

#End Region

#Region "XML Input/Output Methods"
        ''' <summary>
        ''' Writes a single element named by ElementName in the set's namespace. This set's
        ''' properties go under General first, and the base class content is written inside the same
        ''' element before it is closed, so the order of these calls fixes the XML layout.
        ''' </summary>
        Public Overrides Function WriteElement(writer As System.Xml.XmlTextWriter) As Xml.XmlTextWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes the same General properties as WriteElement, but without an enclosing element, so
        ''' the caller must supply the wrapper.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As Xml.XmlTextWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' A Nothing iterator is skipped silently, whereas the writers throw on Nothing; properties
        ''' are read from the same General group that the writers use.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing = False Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)
            End If

        End Sub

        ''' <summary>
        ''' Mirrors ReadElement for the options data, including the silent skip when the iterator is
        ''' Nothing.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing = False Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If

        End Sub
#End Region

        ''' <summary>
        ''' Returns True only if the exercise's Edit does. Nothing, items that are not exercises,
        ''' and exercises of another class all fall through to False. For a LineGraphsExercise
        ''' itself, Edit shows the no-editor message and returns False.
        ''' </summary>
        Public Overrides Function EditItem(item As ZallaLor.MathResourceStudio6.Items.Item) As Boolean

            If item Is Nothing = False Then
                Select Case item.ItemType
                    Case Enumerations.ItemTypeEnumeration.Exercise
                        Dim exercise As LineGraphsExercise = TryCast(item, LineGraphsExercise)
                        If exercise Is Nothing = False Then
                            Return exercise.Edit
                        End If
                End Select
            End If

            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone gives a shallow copy that shares reference fields with this set; that
        ''' copy is handed to the base Clone overload, and its result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedSet As LineGraphs = DirectCast(MyBase.MemberwiseClone(), LineGraphs)
            clonedSet = DirectCast(Me.Clone(clonedSet), LineGraphs)
            Return clonedSet
        End Function

    End Class

    ''' <summary>
    ''' A single exercise made of an exercise number and one LineGraph, with the graph placed to the
    ''' right of the numbering area.
    ''' </summary>
    Public Class LineGraphsExercise
        Inherits ZallaLor.MathResourceStudio6.Items.Exercise

#Region "Properties"
        ''' <summary>
        ''' Each exercise gets its own LineGraph when constructed, and Clone replaces it with a copy
        ''' so the clone does not share it.
        ''' </summary>
        Public Property Graph() As LineGraph = New LineGraph()
#End Region

#Region "Build and Refresh the Exercise"
        ''' <summary>
        ''' Declared Overloads because it adds parameters; it only builds the grid and applies no
        ''' formatting.
        ''' </summary>
        Public Overloads Sub CreateStructure(columns As Integer, rows As Integer)
            Graph.Build(columns, rows)
        End Sub

        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, mirrorCoordinates As Boolean, graphSize As Integer, horizontalVisible As Boolean,
                                          horizontalStyle As GraphingCoordinateStyleEnumeration, horizontalOrder As GraphingOrderEnumeration, horizontalStartPoint As Integer,
                                          horizontalIncrement As Integer, verticalVisible As Boolean, verticalStyle As GraphingCoordinateStyleEnumeration,
                                          verticalOrder As GraphingOrderEnumeration, verticalStartPoint As Integer, verticalIncrement As Integer, graphLineStyle As GraphingLineStyleEnumeration,
                                          graphLineColor As Color)
            ' A Nothing font falls back to a 12-point sans-serif font, so Graph.Refresh always
            ' receives a font.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
            End If
            Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle, graphLineColor)

        End Sub
#End Region

#Region "Calculate all exercise dimensions that have been changed"
        ''' <summary>
        ''' The outer width covers the numbering area, a 4-unit gap and the graph. For example, a
        ''' graph 300 wide with a numbering area 50 wide gives InnerWidth 300 and OuterWidth 354.
        ''' The height comes from the graph alone.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerWidth = Graph.Width
            OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = Graph.Height
        End Sub

#End Region

#Region "Set exercise component location relative to the entire exercise"
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)
            ' Places the graph after the numbering area plus the same 4-unit gap counted in
            ' CalculateDimensions; with left at 100 and a numbering width of 50, the graph starts
            ' at 154.
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)

        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)

            MyBase.SetLocationTop(top)
            ' The graph shares the exercise's top edge.
            Graph.SetLocationTop(top)

        End Sub
#End Region

#Region "ApplyKeyColorChange()"
        ''' <summary>
        ''' This method queries each of the component parts of the exercise and applies 
        ''' the specified key color to each one that is marked as a key line color no
        ''' matter what the original line color is.
        ''' </summary>
        ''' <param name="keyColor"></param>
        ''' <remarks>Only the graph is impacted by this change.</remarks>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            ' Delegates entirely to the graph, so the exercise number is not recolored here.
            Graph.RefreshKeyColor(keyColor)
        End Sub

#End Region

#Region "Edit Exercise Contents"
        ''' <summary>
        ''' Edit the particular internal structure of an exercise (i.e. edit grapghics, artwork in geometric shapes)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>This is not a valid function for this file type since the exercise has no individual exercise formats.</remarks>
        Public Overrides Function Edit() As Boolean

            ' Shows the message and reports no change, which is why EditItem returns False for
            ' these exercises.
            Utilities.ShowNoEditorMessage()

            Return False
        End Function
#End Region

#Region "Acquire Formatted Solution"
        ''' <summary>
        ''' Answer keys can optionally be created and this function is used to
        ''' get a string value which can be placed in the answer key.  Formatting
        ''' codes can be used to display super/subscripts or other formattings
        ''' within the answer.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Ordinarily, answer keys are not created for graph paper.</remarks>
        Public Overrides Function AcquireFormattedSolution() As String

            ' Returns Nothing rather than text, so any caller building an answer key must handle
            ' Nothing.
            Return Nothing

        End Function
#End Region

#Region "Adjust Location"
        ''' <summary>
        ''' Adjust the horizontal placement of everything in the exercise by the specified amount.
        ''' </summary>
        ''' <param name="leftAdjustment">The amount (in thousandths of an inch) to adjust the placement.</param>
        ''' <remarks></remarks>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

            ' The base and the graph move by the same amount, so the graph keeps the offset from
            ' the numbering area that SetLocationLeft set.
            MyBase.AdjustLocationLeft(leftAdjustment)

            Graph.AdjustLocationLeft(leftAdjustment)

        End Sub

        ''' <summary>
        ''' Adjust the vertical placement of everything in the exercise by the specified amount.
        ''' </summary>
        ''' <param name="topAdjustment">The amount (in thousandths of an inch) to adjust the placement.</param>
        ''' <remarks></remarks>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

            ' Like the horizontal case, the graph moves with the exercise so it stays on the
            ' exercise's top edge.
            MyBase.AdjustLocationTop(topAdjustment)

            Graph.AdjustLocationTop(topAdjustment)

        End Sub

#End Region

#Region "Clone()"
        Public Overrides Function Clone() As Object
            ' The shallow copy would share ExerciseNumber and Graph with this exercise, so both
            ' are replaced with their own clones; any other reference members stay shared.
            Dim clonedExercise As LineGraphsExercise = DirectCast(MyBase.MemberwiseClone(), LineGraphsExercise)
            clonedExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), ZallaLor.MathResourceStudio6.Components.XLabel)
            clonedExercise.Graph = DirectCast(Me.Graph.Clone(), LineGraph)
            Return clonedExercise
        End Function
#End Region

#Region "Draw the exercise"
        ''' <summary>
        ''' The number is drawn before the graph. Both receive the same offsets because their
        ''' positions were already fixed by SetLocationLeft and SetLocationTop.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            'draw exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'draw the graph
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub
#End Region

#Region "XML Input/Output Methods"
        ''' <summary>
        ''' Writes nothing and returns Nothing instead of the writer it was given; exercises are
        ''' recreated from the set's settings by SetupAfterOpen, not read back from XML.
        ''' </summary>
        Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As Xml.XmlTextWriter

            Return Nothing
        End Function
#End Region

    End Class

End Namespace
