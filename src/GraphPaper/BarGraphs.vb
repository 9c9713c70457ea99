' Defines a worksheet exercise set of blank bar-graph grids and the exercise type that holds one
' grid each. BarGraphs keeps the grid settings, shows them in the property grid and saves them as
' XML under "General". When the set is created or opened, it rebuilds its exercises from
' NumberOfExercises and builds each grid from Columns and Rows. RefreshStructure then sends every
' format setting to each exercise's BarGraph and sizes each exercise from that graph.
' BarGraphsExercise wraps one BarGraph, places it to the right of the exercise number and passes
' moves, key colour changes and drawing on to it.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MakeALineGraph
Imports VisualHint.SmartPropertyGrid
Imports VisualHint.SmartPropertyGrid.EmbeddedEnumerators
Imports System.Drawing
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.Properties.Editors

Namespace GraphPaper
Public Class BarGraphs
    Inherits DocData.ExerciseSet

#Region "Properties"
    ''' <summary>
    ''' The setters store any value as given, with no clamping. The 2 to 40 limit is only declared
    ''' through the PropertyValidator attribute, so a value assigned in code reaches Graph.Build
    ''' unchanged.
    ''' </summary>
    Private _columns As Integer = 10
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
    Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal value As Integer)
            _columns = value
        End Set
    End Property

    Private _rows As Integer = 10
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal value As Integer)
            _rows = value
        End Set
    End Property

    ''' <summary>
    ''' No initialiser, so the mirrored scale is off (False) until the user or a saved file sets it.
    ''' </summary>
    Private _mirrorScale As Boolean
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property MirrorScale() As Boolean
        Get
            Return _mirrorScale
        End Get
        Set(ByVal value As Boolean)
            _mirrorScale = value
        End Set
    End Property

    ''' <summary>
    ''' Graph size is in hundredths of an inch, as the grid comment states, so the default 300 is
    ''' three inches. The setter does not enforce the 200 to 800 range declared in the attribute.
    ''' </summary>
    Private _graphSize As Integer = 300
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
    Public Property GraphSize() As Integer
        Get
            Return _graphSize
        End Get
        Set(ByVal value As Integer)
            _graphSize = value
        End Set
    End Property

    Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Solid", "Dots")>
    Public Property GraphLineStyle() As GraphingLineStyleEnumeration
        Get
            Return _graphLineStyle
        End Get
        Set(value As GraphingLineStyleEnumeration)
            _graphLineStyle = value
        End Set
    End Property

    Private _xVisible As Boolean = True
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property XVisible() As Boolean
        Get
            Return _xVisible
        End Get
        Set(ByVal value As Boolean)
            _xVisible = value
        End Set
    End Property

    Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Numeric", "Alphabetic")>
    Public Property XStyle() As GraphingCoordinateStyleEnumeration
        Get
            Return _xStyle
        End Get
        Set(ByVal value As GraphingCoordinateStyleEnumeration)
            _xStyle = value
        End Set
    End Property

    Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Ascending", "Descending")>
    Public Property XOrder() As GraphingOrderEnumeration
        Get
            Return _xOrder
        End Get
        Set(ByVal value As GraphingOrderEnumeration)
            _xOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The start point is the first label on the horizontal scale and may be negative (down to
    ''' -999). The increment below has a lower bound of 1, so it is never zero or negative through
    ''' the grid.
    ''' </summary>
    Private _xStartPoint As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property XStartPoint() As Integer
        Get
            Return _xStartPoint
        End Get
        Set(ByVal value As Integer)
            _xStartPoint = value
        End Set
    End Property

    Private _xIncrement As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property XIncrement() As Integer
        Get
            Return _xIncrement
        End Get
        Set(ByVal value As Integer)
            _xIncrement = value
        End Set
    End Property

    Private _yVisible As Boolean = True
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property YVisible() As Boolean
        Get
            Return _yVisible
        End Get
        Set(ByVal value As Boolean)
            _yVisible = value
        End Set
    End Property

    Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Numeric", "Alphabetic")>
    Public Property YStyle() As GraphingCoordinateStyleEnumeration
        Get
            Return _yStyle
        End Get
        Set(ByVal value As GraphingCoordinateStyleEnumeration)
            _yStyle = value
        End Set
    End Property

    Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Ascending", "Descending")>
    Public Property YOrder() As GraphingOrderEnumeration
        Get
            Return _yOrder
        End Get
        Set(ByVal value As GraphingOrderEnumeration)
            _yOrder = value
        End Set
    End Property

    Private _yStartPoint As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property YStartPoint() As Integer
        Get
            Return _yStartPoint
        End Get
        Set(ByVal value As Integer)
            _yStartPoint = value
        End Set
    End Property

    Private _yIncrement As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property YIncrement() As Integer
        Get
            Return _yIncrement
        End Get
        Set(ByVal value As Integer)
            _yIncrement = value
        End Set
    End Property

    Private _graphLineColor As Color = Color.Black
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(EditorColor), GetType(UITypeEditor))>
    <ForceEditor()>
    Public Property GraphLineColor() As Color
        Get
            Return _graphLineColor
        End Get
        Set(value As Color)
            _graphLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the property grid page. Properties appear in the order they are appended, so moving a
    ''' block here moves it in the grid. The base call that creates InitCategory must come first,
    ''' because every property and both sub-categories hang off it. GetFinalProperties closes the
    ''' page last.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        ' A null grid is rejected at once, before any category is created.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim InitCategory As PropertyEnumerator = Nothing
        Dim XCategory As PropertyEnumerator = Nothing
        Dim YCategory As PropertyEnumerator = Nothing
        Dim CurrentProperty As PropertyEnumerator = Nothing

        InitCategory = Me.GetInitialProperties2(propGrid)

        CurrentProperty = propGrid.AppendProperty(InitCategory, 4, "Columns", Me, "Columns", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        CurrentProperty.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        CurrentProperty = propGrid.AppendProperty(InitCategory, 4, "Rows", Me, "Rows", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        CurrentProperty.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Check box properties need both the "checkbox" feel and a PropertyCheckboxLook. Leaving
        ' out the look changes how the value is drawn, even though the feel still handles the
        ' editing.
        CurrentProperty = propGrid.AppendProperty(InitCategory, 2, "Mirror Scale", Me, "MirrorScale", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        CurrentProperty.Property.Value.Look = New PropertyCheckboxLook
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."

        CurrentProperty = propGrid.AppendProperty(InitCategory, 5, "Graph Size", Me, "GraphSize", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        CurrentProperty.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


        CurrentProperty = propGrid.AppendProperty(InitCategory, 3, "Line Style", Me, "GraphLineStyle", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentProperty.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed choices, so each radio button gets its
        ' own line. For example, "Solid" and "Dots" give a multiplier of 2.
        CurrentProperty.Property.HeightMultiplier = CurrentProperty.Property.Value.GetDisplayedValues().Length
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Sets the graph line style."

        ' This is the only property tagged Refresh rather than ExerciseSetGenerate. It has no feel
        ' set; the EditorColor attribute on GraphLineColor supplies its editor.
        CurrentProperty = propGrid.AppendProperty(InitCategory, 1, "Graph Line Color", Me, "GraphLineColor", "")
        CurrentProperty.Property.Tag = PropertyTagEnumeration.Refresh
        CurrentProperty.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

        ' The horizontal and vertical settings are grouped under their own sub-categories of
        ' InitCategory. Their "Visible", "Style", "Order", "Start Point" and "Increment" labels
        ' repeat, and only the parent category tells them apart.
        XCategory = propGrid.AppendSubCategory(InitCategory, 1, "Horizontal Scale")

        CurrentProperty = propGrid.AppendProperty(XCategory, 2, "Visible", Me, "XVisible", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        CurrentProperty.Property.Value.Look = New PropertyCheckboxLook
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

        CurrentProperty = propGrid.AppendProperty(XCategory, 3, "Style", Me, "XStyle", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentProperty.Property.Value.Look = New PropertyRadioButtonLook
        CurrentProperty.Property.HeightMultiplier = CurrentProperty.Property.Value.GetDisplayedValues().Length
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Sets the style for the horizontal scale."

        CurrentProperty = propGrid.AppendProperty(XCategory, 3, "Order", Me, "XOrder", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentProperty.Property.Value.Look = New PropertyRadioButtonLook
        CurrentProperty.Property.HeightMultiplier = CurrentProperty.Property.Value.GetDisplayedValues().Length
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Sets the horizontal scale order."

        CurrentProperty = propGrid.AppendProperty(XCategory, 5, "Start Point", Me, "XStartPoint", "")
        CurrentProperty.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        CurrentProperty = propGrid.AppendProperty(XCategory, 5, "Increment", Me, "XIncrement", "")
        CurrentProperty.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        YCategory = propGrid.AppendSubCategory(InitCategory, 1, "Vertical Scale")

        CurrentProperty = propGrid.AppendProperty(YCategory, 2, "Visible", Me, "YVisible", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        CurrentProperty.Property.Value.Look = New PropertyCheckboxLook
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Determines whether the vertical scale is visible on the graph."

        CurrentProperty = propGrid.AppendProperty(YCategory, 3, "Style", Me, "YStyle", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentProperty.Property.Value.Look = New PropertyRadioButtonLook
        CurrentProperty.Property.HeightMultiplier = CurrentProperty.Property.Value.GetDisplayedValues().Length
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Sets the style for the vertical scale."

        CurrentProperty = propGrid.AppendProperty(YCategory, 3, "Order", Me, "YOrder", "")
        CurrentProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        CurrentProperty.Property.Value.Look = New PropertyRadioButtonLook
        CurrentProperty.Property.HeightMultiplier = CurrentProperty.Property.Value.GetDisplayedValues().Length
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        CurrentProperty.Property.Comment = "Sets the vertical scale order."

        CurrentProperty = propGrid.AppendProperty(YCategory, 5, "Start Point", Me, "YStartPoint", "")
        CurrentProperty.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        CurrentProperty = propGrid.AppendProperty(YCategory, 5, "Increment", Me, "YIncrement", "")
        CurrentProperty.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
        CurrentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        Me.GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Initialize"

    ''' <summary>
    ''' Sets this set's identity and defaults. ElementName is the XML element tag used by
    ''' WriteElement. The set starts with two exercises and no answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "GraphPaper.BarGraphs"
        Me.Name = "Bar Graphs"
        Me.Instructions.Text = My.Resources.InstructionsCompleteGraph
        Me.HasAnswerBank = False
        Me.NumberOfExercises = 2
    End Sub

#End Region

    ''' <summary>
    ''' Order matters: CreateStructure loops over Items, so the exercises must exist before their
    ''' grids are built, and both must be done before the base generation runs.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' this is called when the exercise set is first created
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' When a file is opened, the exercises are rebuilt from scratch rather than restored.
    ''' BarGraphsExercise.WriteXml writes nothing, so only the set's properties (read by
    ''' ReadElement) come back. Formatting and dimensions are then reapplied with RefreshStructure
    ''' before the base setup receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' this is called when a saved file is opened
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, so RefreshStructure reads the set's Appearance and Numbering
    ''' settings after the base has handled them.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Bar-graph exercises hold no generated values; their content comes only from Columns, Rows
    ''' and the format settings, so there is nothing to regenerate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' This should not be called for this exercise set
    End Sub

    ''' <summary>
    ''' Replaces every item with fresh exercises numbered from 0. NumberOfExercises = 2 gives
    ''' indices 0 and 1. A count of 0 makes the loop run 0 To -1 and leaves Items empty.
    ''' </summary>
    Public Sub CreateExercises()
        'create exercises
        Me.Items.Clear()
        Dim exercise As BarGraphsExercise
        For ExerciseIndex As Integer = 0 To NumberOfExercises - 1
            exercise = New BarGraphsExercise()
            exercise.ExerciseIndex = ExerciseIndex
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Every item is DirectCast to BarGraphsExercise, so any other item type in Items throws
    ''' InvalidCastException here and in RefreshStructure. The same Columns and Rows go to every
    ''' exercise.
    ''' </summary>
    Public Sub CreateStructure()
        For Each item As Items.Item In Me.Items
            DirectCast(item, BarGraphsExercise).CreateStructure(Me.Columns, Me.Rows)
        Next
    End Sub

    ''' <summary>
    ''' Runs in two passes. First, each graph gets its font, colours and scale settings, and each
    ''' exercise number is refreshed. Then all exercises are measured, so CalculateDimensions reads
    ''' Graph sizes and numbering widths after the format and numbering changes have been applied.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each item As Items.Item In Me.Items
            With DirectCast(item, BarGraphsExercise)
                ' The Appearance font and colours style the graph; the key colour is passed as
                ' well. The X settings map to the horizontal parameters and the Y settings map to
                ' the vertical ones, in the same order as RefreshStructureFormat declares them.
                .RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.MirrorScale, Me.GraphSize, XVisible, XStyle, XOrder, XStartPoint, XIncrement, YVisible, YStyle, YOrder, YStartPoint, YIncrement, Me.GraphLineStyle, Me.GraphLineColor)
                .RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            End With
        Next

        For Each item As Items.Item In Me.Items
            DirectCast(item, BarGraphsExercise).CalculateDimensions()
        Next

    End Sub

#Region "Apply Color Change"
    ''' <summary>
    ''' The base class handles its own colour targets first. Only the GraphLines target changes
    ''' GraphLineColor here; the graphs see the new colour on the next RefreshStructure.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As System.Drawing.Color)
        'This is called when the color is changed
        MyBase.ApplyColorChange(applyChangeTo, newColor)
        If applyChangeTo = ColorChangeEnumeration.GraphLines Then
            GraphLineColor = newColor

        End If
    End Sub


#End Region

#Region "Write"

    ''' <summary>
    ''' Writes one element named by ElementName in the shown namespace. It contains this set's
    ''' properties under "General", followed by whatever the base writes. The end tag must come
    ''' after the base content, or the base output would fall outside the element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'start elelment
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'get properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' write base properties
        writer = MyBase.WriteElement(writer)

        'close the start tag
        writer.WriteEndElement()

        Return writer

    End Function
    ''' <summary>
    ''' Unlike WriteElement, no wrapping element is opened here: the "General" properties and the
    ''' base options go straight into whatever element the caller has open.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'get properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write base options
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

#End Region
#Region "Read"

    ''' <summary>
    ''' A null iterator is quietly skipped, while a null writer throws. Properties are read under
    ''' "General" and then the base reads, mirroring the order in WriteElement.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)
    End Sub


#End Region
#Region "Edit"
    ''' <summary>
    ''' Every shown path returns False. Nothing and non-exercise items fall through to the final
    ''' Return. A bar-graph exercise returns the result of its Edit, which only shows a message and
    ''' returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then
        ElseIf item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim myBarGraphExercise As BarGraphsExercise = TryCast(item, BarGraphsExercise)
            If myBarGraphExercise IsNot Nothing Then
                Return myBarGraphExercise.Edit()
            End If
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy of the set. That copy is then passed to the Clone
    ''' overload that takes an object, and its result, cast back to BarGraphs, is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim workingExerciseSet As BarGraphs = DirectCast(Me.MemberwiseClone, BarGraphs)
        workingExerciseSet = DirectCast(Clone(workingExerciseSet), BarGraphs)

        Return workingExerciseSet
    End Function

End Class


''' <summary>
''' Each exercise owns one BarGraph; the exercise's own area is its number label plus the graph
''' beside it.
''' </summary>
Public Class BarGraphsExercise
    Inherits Exercise

    ''' <summary>
    ''' Each new exercise starts with its own BarGraph instance; Clone replaces it with the graph's
    ''' clone.
    ''' </summary>
    Private _graph As BarGraph = New BarGraph
    Public Property Graph() As BarGraph
        Get
            Return _graph
        End Get
        Set(ByVal value As BarGraph)
            _graph = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the grid to the given number of columns and rows. It must run before
    ''' RefreshStructureFormat, since SetupAfterOpen and ExerciseSetGenerate always build before
    ''' formatting.
    ''' </summary>
    Public Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)
        Me.Graph.Build(columns, rows)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
        ' A missing font falls back to a 12-point sans-serif font, so the graph always gets a font
        ' object.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(CSng(12.0))
        End If
        Me.Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle, graphLineColor)
    End Sub

    ''' <summary>
    ''' Width is the graph width plus a 4-unit gap plus the numbering area, matching the offset used
    ''' in SetLocationLeft. For example, a graph 300 wide with a 30-wide numbering area gives
    ''' OuterWidth 334. Only InnerHeight is set here; the outer height is left to the base class.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

#Region "Calculate Outer dimensions"
        Me.InnerWidth = Me.Graph.Width
        Me.OuterWidth = Me.Graph.Width + 4 + Me.ExerciseNumberingAreaWidth
        Me.InnerHeight = Me.Graph.Height
#End Region

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Places the graph after the number area and the same 4-unit gap. Left 100 with a
        ' numbering width of 30 puts the graph at 134.
        Me.Graph.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + 4)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' The graph's top lines up with the exercise's top; no vertical gap is added.
        Me.Graph.SetLocationTop(top)
    End Sub

    ''' <summary>
    ''' Only the graph receives the new key colour; the base implementation is not called here.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.Graph.RefreshKeyColor(keyColor)
    End Sub
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' These exercises have no text solution, so Nothing is returned.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

#Region "Clone"

    ''' <summary>
    ''' The exercise and its graph move by the same amount, so the gap set by SetLocationLeft stays
    ''' the same.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.Graph.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.Graph.AdjustLocationTop(topAdjustment)
    End Sub


    ''' <summary>
    ''' MemberwiseClone copies fields shallowly. ExerciseNumber and Graph are then replaced with the
    ''' results of their own Clone calls, so edits to the copy's graph or number do not go through
    ''' the original's references. Any other reference fields stay shared.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim workingExercise As BarGraphsExercise = DirectCast(Me.MemberwiseClone, BarGraphsExercise)
        workingExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        workingExercise.Graph = DirectCast(Me.Graph.Clone, BarGraph)
        Return workingExercise
    End Function

#End Region


#Region "Draw"
    ''' <summary>
    ''' Draws the number first and then the graph, both with the same offsets and zoom; their
    ''' positions come from SetLocationLeft and SetLocationTop.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)


        'draw exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Me.Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)


    End Sub

#End Region
#Region "Write"
    ''' <summary>
    ''' Returns Nothing without writing anything, so no per-exercise data is saved; SetupAfterOpen
    ''' rebuilds the exercises from the set's properties.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region
End Class


End Namespace
