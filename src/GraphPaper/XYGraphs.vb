' Builds printable XY graph-paper worksheets with blank grids and no answers to work out. XYGraphs
' keeps the grid settings, shows them in the property grid and reads or writes them as XML under
' the "General" group. XYGraphsExercise wraps one XYGraph and passes layout, drawing and key
' colour calls on to it. Generation must call CreateExercises before CreateStructure, because
' CreateStructure only touches existing Items. On opening, both run again and are followed by
' RefreshStructure, which formats every graph and then sizes every exercise.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MakeALineGraph
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace GraphPaper

''' <summary>
''' Exercise set whose settings apply to every exercise in it; each exercise gets the same grid,
''' size, scales and line look.
''' </summary>
Public Class XYGraphs
    Inherits DocData.ExerciseSet

#Region " Properties "

    ''' <summary>
    ''' The setter stores any value it is given; the 2 to 40 range comes from the PropertyValidator
    ''' attribute, which the property grid enforces.
    ''' </summary>
    Private _columns As Integer = 10
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
    Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal AssignValue As Integer)
            _columns = AssignValue
        End Set
    End Property

    Private _rows As Integer = 10
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)>
    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal AssignValue As Integer)
            _rows = AssignValue
        End Set
    End Property

    ''' <summary>
    ''' Measured in hundredths of an inch, as the grid description says, so the default of 300 gives
    ''' a 3 inch graph.
    ''' </summary>
    Private _graphSize As Integer = 300
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
    Public Property GraphSize() As Integer
        Get
            Return _graphSize
        End Get
        Set(ByVal AssignValue As Integer)
            _graphSize = AssignValue
        End Set
    End Property

    ''' <summary>
    ''' The two labels name the radio buttons shown for the enumeration in the grid.
    ''' </summary>
    Private _graphLineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
    <Browsable(True), PropertyValueDisplayedAs("Solid", "Dots")>
    Public Property GraphLineStyle() As GraphingLineStyleEnumeration
        Get
            Return _graphLineStyle
        End Get
        Set(ByVal assignValue As GraphingLineStyleEnumeration)
            _graphLineStyle = assignValue
        End Set
    End Property

    Private _xVisible As Boolean = True
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property XVisible() As Boolean
        Get
            Return _xVisible
        End Get
        Set(ByVal AssignValue As Boolean)
            _xVisible = AssignValue
        End Set
    End Property

    Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    <Browsable(True), PropertyValueDisplayedAs("Numeric", "Alphabetic")>
    Public Property XStyle() As GraphingCoordinateStyleEnumeration
        Get
            Return _xStyle
        End Get
        Set(ByVal assignValue As GraphingCoordinateStyleEnumeration)
            _xStyle = assignValue
        End Set
    End Property

    ''' <summary>
    ''' Passed to each graph's Refresh as the horizontal increment; the grid limits it to 1 through
    ''' 999.
    ''' </summary>
    Private _xIncrement As Integer = 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property XIncrement() As Integer
        Get
            Return _xIncrement
        End Get
        Set(ByVal AssignValue As Integer)
            _xIncrement = AssignValue
        End Set
    End Property

    Private _yVisible As Boolean = True
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property YVisible() As Boolean
        Get
            Return _yVisible
        End Get
        Set(ByVal AssignValue As Boolean)
            _yVisible = AssignValue
        End Set
    End Property

    Private _yIncrement As Integer = 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property YIncrement() As Integer
        Get
            Return _yIncrement
        End Get
        Set(ByVal AssignValue As Integer)
            _yIncrement = AssignValue
        End Set
    End Property

    ''' <summary>
    ''' Edited through the custom colour editor; ForceEditor makes the grid use that editor for the
    ''' value.
    ''' </summary>
    Private _graphLineColor As Color = Color.Black
    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor()>
    Public Property GraphLineColor() As Color
        Get
            Return _graphLineColor
        End Get
        Set(ByVal AssignValue As Color)
            _graphLineColor = AssignValue
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Adds this set's entries between the base set's initial and final entries, binding each one
    ''' to a property of Me by name. Each entry except Graph Line Color is tagged
    ''' ExerciseSetGenerate; the colour entry is tagged Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        ' A null grid fails at once rather than at the first AppendProperty call.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim initialProperties As PropertyEnumerator = Nothing
        Dim subProperties As PropertyEnumerator = Nothing
        Dim myProp As PropertyEnumerator = Nothing

        ' The returned enumerator is the parent under which every top-level entry below is added.
        initialProperties = GetInitialProperties2(propGrid)

        myProp = propGrid.AppendProperty(initialProperties, 4, "Columns", Me, "Columns", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myProp.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        myProp = propGrid.AppendProperty(initialProperties, 4, "Rows", Me, "Rows", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myProp.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        myProp = propGrid.AppendProperty(initialProperties, 5, "Graph Size", Me, "GraphSize", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myProp.Property.Comment = "Sets the graph size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        myProp = propGrid.AppendProperty(initialProperties, 3, "Line Style", Me, "GraphLineStyle", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myProp.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed values, so each radio button gets its own
        ' line; with "Solid" and "Dots" the row is twice as tall.
        myProp.Property.HeightMultiplier = myProp.Property.Value.GetDisplayedValues.Length
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myProp.Property.Comment = "Sets the graph line style."

        myProp = propGrid.AppendProperty(initialProperties, 1, "Graph Line Color", Me, "GraphLineColor", "")
        myProp.Property.Tag = PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

        ' The Visible and Increment pair for each axis is grouped in its own subcategory;
        ' subProperties is reused for the vertical group below.
        subProperties = propGrid.AppendSubCategory(initialProperties, 1, "Horizontal Scale")

        myProp = propGrid.AppendProperty(subProperties, 2, "Visible", Me, "XVisible", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myProp.Property.Value.Look = New PropertyCheckboxLook
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myProp.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

        myProp = propGrid.AppendProperty(subProperties, 5, "Increment", Me, "XIncrement", "")
        myProp.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subProperties = propGrid.AppendSubCategory(initialProperties, 1, "Vertical Scale")

        myProp = propGrid.AppendProperty(subProperties, 2, "Visible", Me, "YVisible", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myProp.Property.Value.Look = New PropertyCheckboxLook
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myProp.Property.Comment = "Determines whether the vertical scale is visible on the graph."

        myProp = propGrid.AppendProperty(subProperties, 5, "Increment", Me, "YIncrement", "")
        myProp.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
        myProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Called after all of this set's entries, so whatever the base adds comes after them.
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName is also the XML element name that WriteElement writes. By default a new set has
    ''' two exercises and no answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.ElementName = "GraphPaper.XYGraphs"

        Me.Name = "XY Graphs"
        Me.Instructions.Text = My.Resources.Resources.InstructionsCompleteGraph
        Me.HasAnswerBank = False
        Me.NumberOfExercises = 2
    End Sub

    ''' <summary>
    ''' Rebuilds the exercises from NumberOfExercises and then builds each grid from Columns and
    ''' Rows before the base generation runs.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' On open, the exercises are rebuilt from the loaded settings and then formatted and sized,
    ''' all before the base receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and then the current settings and fonts are pushed into every
    ''' graph again.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' The grids have no generated content, so a new layout comes only from ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Discards the existing exercises and adds NumberOfExercises new ones with indexes starting at
    ''' 0; the default of 2 gives indexes 0 and 1. If the count is 0 or less, Items is left empty.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()

        Dim newExercise As XYGraphsExercise
        For i As Integer = 0 To Me.NumberOfExercises - 1
            newExercise = New XYGraphsExercise
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim myExercise As XYGraphsExercise
        ' The typed loop variable casts each item to XYGraphsExercise, so an item of any other
        ' type would raise InvalidCastException.
        For Each myExercise In Me.Items
            myExercise.CreateStructure(Columns, Rows)
        Next
    End Sub

    ''' <summary>
    ''' Uses two passes so that every graph is formatted before any exercise reads its graph's size.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim myExercise As XYGraphsExercise
        For Each myExercise In Me.Items
            myExercise.RefreshStructureFormat(Me.Appearance.MyFont, _
                                              Me.Appearance.MyColor, _
                                              Me.Appearance.MyKeyColor, _
                                              Me.GraphSize, _
                                              Me.XVisible, _
                                              Me.XIncrement, _
                                              Me.YVisible, _
                                              Me.YIncrement, _
                                              Me.GraphLineStyle, _
                                              Me.GraphLineColor)
            myExercise.RefreshExerciseNumber(Me.Numbering.MyFont, _
                                             Me.Numbering.MyColor)
        Next

        ' CalculateDimensions reads Graph.Width and Graph.Height, so it runs after the Refresh
        ' calls that passed in the size and font.
        For Each myExercise In Me.Items
            myExercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' The base handles every other target. GraphLines only stores the colour, and the graphs show
    ''' it after the next RefreshStructure.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
        MyBase.ApplyColorChange(applyChangeTo, newColor)

        Select Case applyChangeTo
        Case ColorChangeEnumeration.GraphLines
            Me.GraphLineColor = newColor
        End Select
    End Sub

#Region " Xml "

    ''' <summary>
    ''' Writes this set's settings and then the base content inside one element named by ElementName
    ''' in the given namespace. The end element must follow the base write so that the base content
    ''' stays nested inside it.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Like WriteElement, but without the wrapping element.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' A null iterator is ignored quietly, whereas the writers throw on a null writer.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Reads the same "General" group that WriteOptions writes.
        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)

    End Sub

#End Region

#Region "Edit"
    ''' <summary>
    ''' Only exercises of this set's type are passed on for editing; anything else returns False.
    ''' With the Edit shown below, the result is False on every path.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean

        If item Is Nothing Then Return False

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim myGraph As XYGraphsExercise = TryCast(item, XYGraphsExercise)
            If myGraph IsNot Nothing Then
                Return myGraph.Edit()
            End If
        End If

        Return False
    End Function
#End Region

#Region " Clone "

    ''' <summary>
    ''' Starts from a shallow copy and hands it to the base Clone overload, whose result is
    ''' returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As XYGraphs = MemberwiseClone()
        myClone = Me.Clone(myClone)
        Return myClone
    End Function

#End Region

End Class

''' <summary>
''' One exercise: a graph placed to the right of the exercise number area, with a gap of 4 between
''' them.
''' </summary>
Public Class XYGraphsExercise
    Inherits Items.Exercise

#Region " Properties "

    ''' <summary>
    ''' Each new exercise creates its own XYGraph.
    ''' </summary>
    Private _graph As New XYGraph
    Public Property Graph() As XYGraph
        Get
            Return _graph
        End Get
        Set(ByVal AssignValue As XYGraph)
            _graph = AssignValue
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds only the grid cells; fonts, size and scales are applied later through
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overloads Sub CreateStructure(columns As Integer, rows As Integer)
        Me.Graph.Build(columns, rows)
    End Sub

    Public Sub RefreshStructureFormat(font As Drawing.Font, color As Drawing.Color, keyColor As Drawing.Color, graphSize As Integer, horizontalVisible As Boolean, horizontalIncrement As Integer, verticalVisible As Boolean, verticalIncrement As Integer, graphLineStyle As GraphingLineStyleEnumeration, graphLineColor As Drawing.Color)
        ' A missing font falls back to a 12 point sans serif font rather than passing null to the
        ' graph.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Graph.Refresh(font, color, keyColor, graphSize, horizontalVisible, horizontalIncrement, verticalVisible, verticalIncrement, graphLineStyle, graphLineColor)
    End Sub

    ''' <summary>
    ''' For example, a graph 300 wide with a numbering area 30 wide gives InnerWidth 300 and
    ''' OuterWidth 334. The extra 4 is the gap that SetLocationLeft leaves.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        InnerWidth = Me.Graph.Width
        OuterWidth = Me.Graph.Width + 4 + Me.ExerciseNumberingAreaWidth
        InnerHeight = Me.Graph.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Shifts the graph past the numbering area plus the same gap of 4; with left 100 and
        ' numbering width 30, the graph starts at 134.
        Me.Graph.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + 4)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        ' The number and the graph share the same top edge.
        Me.Graph.SetLocationTop(top)
    End Sub

    ''' <summary>
    ''' Only the graph is recoloured; the base is not called here.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Drawing.Color)
        Me.Graph.RefreshKeyColor(keyColor)
    End Sub


#Region "Edit"
    Public Overrides Function Edit() As Boolean

        Utilities.ShowNoEditorMessage()

        Return False
    End Function
#End Region


    ''' <summary>
    ''' Graph paper has no solution text to give.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves the base position and the graph by the same amount so they stay lined up.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.Graph.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Me.Graph.AdjustLocationTop(topAdjustment)
    End Sub

#Region " Clone "

    ''' <summary>
    ''' Replaces the number and graph references, which the shallow copy would share, with the
    ''' results of their own Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As XYGraphsExercise = MemberwiseClone()

        myClone.ExerciseNumber = Me.ExerciseNumber.Clone
        myClone.Graph = Me.Graph.Clone

        Return myClone
    End Function

#End Region


    ''' <summary>
    ''' Draws the number first and then the graph, both with the same offsets, zoom and key flag.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    ''' <summary>
    ''' Writes nothing for the exercise and returns Nothing rather than the writer.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As Xml.XmlTextWriter

        Return Nothing
    End Function

End Class

End Namespace
