' Defines a line-graph exercise set and the five flags that decide how its generated data moves
' across the x-axis. LineGraphs loads its data labels at construction from the XML file named in
' the application's file-path settings and falls back to default labels. Generation runs
' GenerateNewData to fill ValueSets with one y-value per label. CreateExercises then wraps each
' value set in a LineGraphsExercise, and CreateStructure and RefreshStructure lay the exercises
' out using the size, title and color settings. GraphProgressions is bound to checkboxes in the
' property grid and is read by AcquireProgressionList. Saved documents carry the settings and
' value sets, which ReadElement restores before SetupAfterOpen rebuilds the exercises.
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeALineGraph

    ''' <summary>
    ''' Holds five independent flags, each shown as a checkbox in the property grid. Any combination
    ''' may be on: LineGraphs picks one checked progression at random for each value set, and falls
    ''' back to Random when none is checked.
    ''' </summary>
    Public Class GraphProgressions
        Implements IDisposable

        Private _random As Boolean
        ''' <summary>
        ''' Arc is the only progression on by default, so a new set draws arc-shaped data until the
        ''' checkboxes are changed.
        ''' </summary>
        Private _arc As Boolean = True
        Private _reverseArc As Boolean
        Private _ascending As Boolean
        Private _descending As Boolean

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property Random() As Boolean
            Get
                Return _random
            End Get
            Set(value As Boolean)
                _random = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property Arc() As Boolean
            Get
                Return _arc
            End Get
            Set(value As Boolean)
                _arc = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property ReverseArc() As Boolean
            Get
                Return _reverseArc
            End Get
            Set(value As Boolean)
                _reverseArc = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property Ascending() As Boolean
            Get
                Return _ascending
            End Get
            Set(value As Boolean)
                _ascending = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property Descending() As Boolean
            Get
                Return _descending
            End Get
            Set(value As Boolean)
                _descending = value
            End Set
        End Property

        ''' <summary>
        ''' Appends property objects to the property enumerator
        ''' </summary>
        ''' <param name="propGrid">The grid that the properties will be attached to</param>
        ''' <param name="categoryEnum">The category that they will be put under</param>
        ''' <remarks>The categoryEnum should have a category in the Current property</remarks>
        Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid,
                                 ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator)
            ' Adds a "Graph Progressions" subcategory under the given category and binds one
            ' checkbox row per flag to this instance by property name. The names passed to
            ' AppendProperty must therefore match the public properties above.
            Dim subCatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            subCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Progressions")
            ' Every row here is tagged ExerciseSetGenerate, which groups these flags with the data
            ' settings of LineGraphs rather than with its appearance settings, which carry the
            ' Refresh tag.
            pe = propGrid.AppendProperty(subCatEnum, 2, "Arc", Me, "Arc", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.ImageIndex = 3
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Data progresses in an arc."
            pe = propGrid.AppendProperty(subCatEnum, 2, "Reverse Arc", Me, "ReverseArc", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.ImageIndex = 4
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Data progresses in a reverse arc."

            pe = propGrid.AppendProperty(subCatEnum, 2, "Ascending", Me, "Ascending", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.ImageIndex = 5
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Data progresses in an ascending line."
            pe = propGrid.AppendProperty(subCatEnum, 2, "Descending", Me, "Descending", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.ImageIndex = 6
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Data progresses in a descending line."

            pe = propGrid.AppendProperty(subCatEnum, 2, "Random", Me, "Random", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.ImageIndex = 7
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Data is random."

        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns Nothing for a null writer instead of throwing. Otherwise the shared XML helper
        ''' writes this object's properties under the "DataProgressions" group, and the writer it
        ''' returns is passed back for chaining.
        ''' </summary>
        Public Function WriteProperties(writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Return Nothing
            writer = XmlUtilities.WriteProperties(writer, Me, "DataProgressions")

            Return writer
        End Function

        Public Function ReadProperties(navigator As XPathNavigator) As Boolean
            Return True
        End Function

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Exercise set whose exercises are line graphs. It owns the label list (the x-axis points),
    ''' the generated value sets (the y-values), and the range, scale, grid, size, title and color
    ''' settings that generation and layout read.
    ''' </summary>
    Public Class LineGraphs
        Inherits ZallaLor.MathResourceStudio6.DocData.ExerciseSet

        ''' <summary>
        ''' Holds one value set per exercise. CreateExercises indexes this collection by exercise
        ''' number, so it must hold at least NumberOfExercises entries before exercises are built.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of LineGraphsValueSet)
        ''' <summary>
        ''' Each label becomes one x-axis point, so the label count fixes how many values every
        ''' value set gets.
        ''' </summary>
        Private _dataLabels As New MyCollections.TCollection(Of DataLabel)
        ''' <summary>
        ''' RangeHigh and RangeLow bound the generated y-values. ScaleTopValue, the top of the drawn
        ''' axis that starts at 0, is kept separately from this data range.
        ''' </summary>
        Private _rangeHigh As Integer = 100
        Private _rangeLow As Integer = 10
        Private _graphProgressions As New GraphProgressions
        Private _scaleTopValue As Integer = 100
        ''' <summary>
        ''' Number of horizontal grid lines copied into each value set. GenerateNewData raises
        ''' anything below 3 to 3 because the setter does no checking of its own.
        ''' </summary>
        Private _gridLines As Integer = 11
        Private _graphWidth As Integer = 300
        Private _graphHeight As Integer = 300
        Private _editDataItems As String = String.Empty
        Private _graphTitle As String = "Graph Title"
        Private _yAxisTitle As String = "Y-Axis Title"
        Private _xAxisTitle As String = "X-Axis Title"
        Private _graphBackgroundColor As Color = Color.White
        Private _graphLineColor As Color = Color.Black


        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of LineGraphsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        Public ReadOnly Property DataLabels() As MyCollections.TCollection(Of DataLabel)
            Get
                Return _dataLabels
            End Get
        End Property


        ''' <summary>
        ''' The min/max validator attributes are enforced only by the property grid; the setters
        ''' accept any value, so code that assigns these properties directly must keep within the
        ''' stated ranges itself.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 1000)>
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal Value As Integer)
                _rangeHigh = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 1000)>
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal Value As Integer)
                _rangeLow = Value
            End Set
        End Property

        ''' <summary>
        ''' Replaceable as a whole. Clone builds a fresh GraphProgressions so that a cloned set does
        ''' not share these flags with the original.
        ''' </summary>
        Public Property GraphProgressions() As GraphProgressions
            Get
                Return _graphProgressions
            End Get
            Set(value As GraphProgressions)
                _graphProgressions = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 10, 1000)>
        Public Property ScaleTopValue() As Integer
            Get
                Return _scaleTopValue
            End Get
            Set(ByVal Value As Integer)
                _scaleTopValue = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 3, 21)>
        Public Property GridLines() As Integer
            Get
                Return _gridLines
            End Get
            Set(ByVal Value As Integer)
                _gridLines = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 200, 800)>
        Public Property GraphWidth() As Integer
            Get
                Return _graphWidth
            End Get
            Set(ByVal Value As Integer)
                _graphWidth = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 200, 800)>
        Public Property GraphHeight() As Integer
            Get
                Return _graphHeight
            End Get
            Set(ByVal Value As Integer)
                _graphHeight = Value
            End Set
        End Property

        <ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio6.Properties.TypeConverters.ConverterGeneric))>
        Public Property EditDataItems() As String
            Get
                Return _editDataItems
            End Get
            Set(Value As String)
                ' Any value assigned is discarded, so the property always reads as an empty
                ' string. It is bound to the edit-button row in GetProperties, while the labels
                ' themselves are changed through the DataItemsEditor dialog in EditElement1.
                Value = String.Empty
                _editDataItems = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property GraphTitle() As String
            Get
                Return _graphTitle
            End Get
            Set(ByVal Value As String)
                _graphTitle = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property YAxisTitle() As String
            Get
                Return _yAxisTitle
            End Get
            Set(ByVal Value As String)
                _yAxisTitle = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property XAxisTitle() As String
            Get
                Return _xAxisTitle
            End Get
            Set(ByVal Value As String)
                _xAxisTitle = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
        <VisualHint.SmartPropertyGrid.ForceEditor()>
        Public Property GraphBackgroundColor() As Color
            Get
                Return _graphBackgroundColor
            End Get
            Set(ByVal Value As Color)
                _graphBackgroundColor = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        <ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
        <VisualHint.SmartPropertyGrid.ForceEditor()>
        Public Property GraphLineColor() As Color
            Get
                Return _graphLineColor
            End Get
            Set(ByVal Value As Color)
                _graphLineColor = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the grid for this set in three subcategories (Graph Data, Titles, Graph Size)
        ''' between the base class's opening and closing property calls. Rows that change the
        ''' generated data are tagged ExerciseSetGenerate, and rows that only change appearance are
        ''' tagged Refresh.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim catEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim subCatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            ' GetInitialProperties supplies the top-level category that every subcategory below
            ' hangs from.
            catEnum = GetInitialProperties(propGrid)

            subCatEnum = propGrid.AppendSubCategory(catEnum, 1, "Graph Data")

            pe = propGrid.AppendProperty(subCatEnum, 12, "Edit Data Labels", Me, "EditDataItems", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.ImageIndex = 0
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Opens the data label editor to add or edit data labels."

            pe = propGrid.AppendProperty(subCatEnum, 1, "Data High", Me, "RangeHigh", "")
            pe.Property.Comment = "Sets the high end of the data values range for the y axis. Valid values: 0 to 1000"
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(subCatEnum, 1, "Data Low", Me, "RangeLow", "")
            pe.Property.Comment = "Sets the low end of the data values range for the y axis. Valid values: 0 to 1000"
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(subCatEnum, 1, "Scale Top Value", Me, "ScaleTopValue", "")
            pe.Property.Comment = "Sets the top end of the scale for the y axis. Valid values: 10 to 1000"
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(subCatEnum, 4, "Graph Lines", Me, "GridLines", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Comment = "Determines the number of horizontal grid lines in the graph. Range 3 to 21."
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(subCatEnum, 1, "Graph Background Color", Me, "GraphBackgroundColor", "")
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The color used to display the background of the graph. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(subCatEnum, 1, "Graph Line Color", Me, "GraphLineColor", "")
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."

            ' Appends the progression checkboxes to the same Graph Data subcategory, after the
            ' color rows, by delegating to the GraphProgressions instance.
            GraphProgressions.GetProperties(propGrid, subCatEnum)

            subCatEnum = propGrid.AppendSubCategory(catEnum, 1, "Titles")

            pe = propGrid.AppendProperty(subCatEnum, 1, "Graph Title", Me, "GraphTitle", "")
            pe.Property.Comment = "Sets the title of the graph."
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

            pe = propGrid.AppendProperty(subCatEnum, 1, "Y-Axis Title", Me, "YAxisTitle", "")
            pe.Property.Comment = "Sets the title of the y-axis."
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

            pe = propGrid.AppendProperty(subCatEnum, 1, "X-Axis Title", Me, "XAxisTitle", "")
            pe.Property.Comment = "Sets the title of the x-axis."
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

            subCatEnum = propGrid.AppendSubCategory(catEnum, 1, "Graph Size")

            pe = propGrid.AppendProperty(subCatEnum, 5, "Width", Me, "GraphWidth", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Sets the width of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."

            pe = propGrid.AppendProperty(subCatEnum, 5, "Height", Me, "GraphHeight", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Sets the height of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."

            ' Called after all subcategories are appended, so the base class's closing rows follow
            ' this set's rows.
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Sets the base-class identity and defaults, then loads the data labels so that a new set
        ''' can be generated right away.
        ''' </summary>
        Public Sub New()
            ' ElementName is also the name of the opening XML element written by WriteElement.
            ElementName = "MakeALineGraph.LineGraphs"
            Name = "Line Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            ' One exercise per set. GenerateNewData and CreateExercises both loop up to this
            ' count.
            NumberOfExercises = 1

            LoadDataItems()

        End Sub

        ''' <summary>
        ''' The order of these calls matters. CreateExercises reads ValueSets, so new data must
        ''' exist first, and CreateStructure works on the exercises that CreateExercises has just
        ''' put in Items.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()

            CreateExercises()

            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Runs after a document is opened. Unlike ExerciseSetGenerate it does not regenerate data:
        ''' it rebuilds the exercises from the ValueSets restored by ReadElement, then applies
        ''' layout with RefreshStructure before the base-class setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)

            CreateExercises()

            CreateStructure()

            RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub

        ''' <summary>
        ''' The base refresh runs first, then every exercise is reformatted and resized with the
        ''' current settings.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Fills the label list from the configured file, and uses the MakeLineGraphUtilities
        ''' defaults instead in four cases: VerifyFilePath returns String.Empty, the document cannot
        ''' be loaded, the file-type marker does not match, or no labels are read.
        ''' </summary>
        Private Sub LoadDataItems()
            Dim sfileName As String = FileUtilities.VerifyFilePath(
                                      My.Forms.FormWorkspace.AppSettings.MyFilePaths.LineGraphDataLabelsFilePath)

            If sfileName = String.Empty Then
                _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
            Else
                Dim doc As New XmlDocument
                ' The XmlDocument created on the line above is replaced by the helper's result,
                ' which may be Nothing.
                doc = XmlUtilities.GetNewXmlDocumentForRead(sfileName)
                If doc Is Nothing Then
                    _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                Else
                    Dim label As DataLabel
                    Dim navigator As XPathNavigator = doc.CreateNavigator

                    ' Checks the file-type marker so that an XML file of another kind is not read
                    ' as labels.
                    If Not XmlUtilities.DataFileTypeIsMatch(navigator, "LineGraphDataLabels") Then
                        _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                    Else
                        ' Finds the first DataLabels element in the document's namespace,
                        ' including the starting node itself. Each of its element children is then
                        ' read as one label.
                        Dim labelsIterator As XPathNodeIterator _
                        = navigator.SelectDescendants("DataLabels", "http://www.zallalor.com", True)

                        labelsIterator.MoveNext()

                        labelsIterator = labelsIterator.Current.SelectChildren(XPathNodeType.Element)

                        If labelsIterator.Count > 0 Then
                            Do While labelsIterator.MoveNext
                                label = New DataLabel
                                label.ReadXml(labelsIterator)
                                Me.DataLabels.Add(label)
                                labelsIterator.Current.MoveToParent()
                            Loop
                        End If

                        ' A file with a matching marker but no label elements still ends up with
                        ' the default labels.
                        If Me.DataLabels.Count = 0 Then
                            _dataLabels = MakeLineGraphUtilities.GetDefaultItems()
                        End If
                    End If
                End If
            End If

        End Sub

        Public Overrides Sub ExerciseSetUpdate()

            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Rebuilds ValueSets with one value set per exercise, each holding one y-value per data
        ''' label, shaped by a progression drawn from the checked flags. Two anchor values are drawn
        ''' once and shared by all value sets: leftMid from the lower third of the range and
        ''' rightMid from the upper third. Arc climbs from leftMid toward the middle label and then
        ''' falls, and reverse arc does the opposite starting from rightMid. Ascending starts at
        ''' leftMid, descending starts at rightMid, and random ignores both anchors.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim lineGraphValueSet As LineGraphsValueSet
            Dim lineGraphValue As LineGraphValue
            ' Works on local copies of the range, so the adjusted rangeLow below never writes back
            ' to the RangeLow property.
            Dim rangeLow As Integer = Me.RangeLow
            Dim rangeHigh As Integer = Me.RangeHigh
            'ensure that grid lines set to valid values
            If Me.GridLines < 3 Then
                Me.GridLines = 3
            End If
            'Adjust range low to ensure valid data set created
            rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)

            Dim progressions As List(Of Integer)
            Dim progression As Integer
            Dim rangeMid As Integer
            Dim rangeMidIndex As Integer
            Dim interval As Integer
            Dim leftMid As Integer
            Dim rightMid As Integer
            Dim value As Integer

            'Check for and add needed components 
            If Me.DataLabels.Count = 0 Then
                ' A placeholder label is added when the list is empty so that every value set gets
                ' at least one point. Its name becomes that point's x-value.
                Dim newItem As New DataLabel
                newItem.Name = "My Data Label"
                Me.DataLabels.Add(newItem)
            End If
            ' Progression codes 0 to 4 match the Case branches below. The list is never empty,
            ' because AcquireProgressionList falls back to code 4.
            progressions = AcquireProgressionList()

            ' Example with the default range 10 to 100, if CheckMinValue leaves 10 unchanged:
            ' rangeMid is 90 \ 3 = 30, leftMid is drawn with bounds 10 and 40, and rightMid with
            ' bounds 70 and 101.
            rangeMid = (rangeHigh - rangeLow) \ 3
            leftMid = MyRandom.Next(rangeLow, rangeLow + rangeMid)
            rightMid = MyRandom.Next((rangeHigh - rangeMid), rangeHigh + 1)
            ' rangeMidIndex is half the label count, rounded by the utility, and marks where arc
            ' and reverse arc turn. The points just before, at and just after it take halved
            ' steps.
            rangeMidIndex = CInt(MyMath.Utilities.RoundToNextWholeNumber(CDec(Me.DataLabels.Count / 2)))

            ' Cleared so that regeneration replaces the previous value sets rather than appending
            ' to them. The exercises built from the old sets are rebuilt later by CreateExercises.
            Me.ValueSets.Clear()
            For valueSetIndex As Integer = 0 To Me.NumberOfExercises - 1
                lineGraphValueSet = New LineGraphsValueSet

                'Import current graph settings
                lineGraphValueSet.ScaleStart = 0
                ' Each value set keeps its own copy of the scale and grid settings, taken at
                ' generation time, and its scale always starts at 0.
                lineGraphValueSet.ScaleEnd = Me.ScaleTopValue
                lineGraphValueSet.GridLines = Me.GridLines

                'Determine current Progression
                progression = progressions(MyRandom.Next(progressions.Count))

                'Create and store values in valueSet
                For index As Integer = 0 To Me.DataLabels.Count - 1
                    ' value is not reset for each point. Every branch except index 0 steps from
                    ' the previous point's value, which is what links the points into a trend.
                    lineGraphValue = New LineGraphValue

                    Select Case progression
                        Case 0  'Arc
                            ' Arc example with six labels, leftMid 25, rightMid 85 and
                            ' rangeMidIndex 3. Index 0 is 25. Index 1 takes the last branch with
                            ' interval 60 \ 2 = 30 and rises. Index 2 gets 60 \ 1 = 60, halved to
                            ' 30. Index 3 gets 60 \ 3 = 20, halved to 10, and still rises. Index 4
                            ' gets 60 \ 2 = 30, halved to 15, and falls. Index 5 gets 60 \ 1 = 60
                            ' and falls.
                            If index = 0 Then
                                value = leftMid
                            ElseIf index = rangeMidIndex - 1 Then
                                interval = (rightMid - leftMid) \ (rangeMidIndex - index)
                                interval \= 2
                                ' Each step is at least 1 wide, so a point can still move even
                                ' when the gap between the anchors is small compared with the
                                ' number of points left.
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value, value + interval + 1)
                                ' Rising steps are capped at rangeHigh and falling steps are
                                ' floored at rangeLow, so stepped points stay inside the data
                                ' range.
                                If value > rangeHigh Then
                                    value = rangeHigh
                                End If
                            ElseIf index = rangeMidIndex Then
                                ' From the middle label onward the gap is divided by the labels
                                ' remaining to the end, instead of by those left before the middle
                                ' label.
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                interval \= 2
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value, value + interval + 1)
                                If value > rangeHigh Then
                                    value = rangeHigh
                                End If
                            ElseIf index = rangeMidIndex + 1 Then
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                interval \= 2
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value - interval, value)
                                If value < rangeLow Then
                                    value = rangeLow
                                End If
                            ElseIf index > rangeMidIndex Then
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value - interval, value)
                                If value < rangeLow Then
                                    value = rangeLow
                                End If
                            Else
                                interval = (rightMid - leftMid) \ (rangeMidIndex - index)
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value, value + interval + 1)
                                If value > rangeHigh Then
                                    value = rangeHigh
                                End If
                            End If
                        ' Mirrors the arc. It starts at rightMid, falls with the same step sizes
                        ' up to rangeMidIndex and rises after it, floored at rangeLow and capped
                        ' at rangeHigh.
                        Case 1 'Reverse Arc
                            If index = 0 Then
                                value = rightMid
                            ElseIf index = rangeMidIndex - 1 Then
                                interval = (rightMid - leftMid) \ (rangeMidIndex - index)
                                interval \= 2
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value - interval, value)
                                If value < rangeLow Then
                                    value = rangeLow
                                End If
                            ElseIf index = rangeMidIndex Then
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                interval \= 2
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value - interval, value)
                                If value < rangeLow Then
                                    value = rangeLow
                                End If
                            ElseIf index = rangeMidIndex + 1 Then
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                interval \= 2
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value, value + interval + 1)
                                If value > rangeHigh Then
                                    value = rangeHigh
                                End If
                            ElseIf index > rangeMidIndex Then
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value, value + interval + 1)
                                If value > rangeHigh Then
                                    value = rangeHigh
                                End If
                            Else
                                interval = (rightMid - leftMid) \ (rangeMidIndex - index)
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value - interval, value)
                                If value < rangeLow Then
                                    value = rangeLow
                                End If
                            End If
                        Case 2 'Ascending
                            ' Ascending spreads the gap between the previous value and rightMid
                            ' over the labels left. For example, a previous value of 40, rightMid
                            ' 85 and three labels remaining give a step of 45 \ 3 = 15.
                            interval = (rightMid - value) \ (Me.DataLabels.Count - index)
                            If interval < 1 Then
                                interval = 1
                            End If
                            If index = 0 Then
                                value = leftMid
                            Else
                                value = MyRandom.Next(value, value + interval + 1)
                                If value > rangeHigh Then
                                    value = rangeHigh
                                End If
                            End If
                        Case 3 'Descending
                            If index = 0 Then
                                interval = (rightMid - leftMid) \ (Me.DataLabels.Count - index)
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = rightMid
                            Else
                                ' Descending spreads the gap between the previous value and
                                ' leftMid over the labels left. For example, a previous value of
                                ' 85, leftMid 25 and four labels remaining give 60 \ 4 = 15, and
                                ' the lower bound passed is one below value - interval.
                                interval = (value - leftMid) \ (Me.DataLabels.Count - index)
                                If interval < 1 Then
                                    interval = 1
                                End If
                                value = MyRandom.Next(value - interval - 1, value)
                                If value < rangeLow Then
                                    value = rangeLow
                                End If
                            End If
                        Case 4  'Random
                            ' Random ignores the anchors and the previous value and draws each
                            ' point with bounds rangeLow and rangeHigh. Any unexpected code is
                            ' handled the same way.
                            value = MyRandom.Next(rangeLow, rangeHigh)
                        Case Else
                            value = MyRandom.Next(rangeLow, rangeHigh)
                    End Select

                    lineGraphValue.YValue = value
                    ' The x-value is the label's name, which pairs each y-value with the label at
                    ' the same index.
                    lineGraphValue.XValue = Me.DataLabels.Item(index).Name

                    lineGraphValueSet.Values.Add(lineGraphValue)
                Next

                Me.ValueSets.Add(lineGraphValueSet)
            Next

        End Sub

        ''' <summary>
        ''' Maps each checked flag to its progression code: Arc 0, ReverseArc 1, Ascending 2,
        ''' Descending 3, Random 4. Each code is added at most once, and GenerateNewData picks from
        ''' the result with a random index.
        ''' </summary>
        Private Function AcquireProgressionList() As List(Of Integer)
            Dim result As New List(Of Integer)

            If Me.GraphProgressions.Arc Then
                result.Add(0)
            End If
            If Me.GraphProgressions.ReverseArc Then
                result.Add(1)
            End If
            If Me.GraphProgressions.Ascending Then
                result.Add(2)
            End If
            If Me.GraphProgressions.Descending Then
                result.Add(3)
            End If
            If Me.GraphProgressions.Random Then
                result.Add(4)
            End If
            ' With nothing checked, Random is used so that generation always has a progression.
            If result.Count = 0 Then
                result.Add(4)
            End If

            Return result
        End Function

        ''' <summary>
        '''     Create and fill exercise collection
        ''' </summary>
        ''' <remarks></remarks>
        Sub CreateExercises()
            ' Existing items are discarded, so the exercises always mirror the current ValueSets.
            Items.Clear()
            Dim exercise As LineGraphsExercise

            For num As Integer = 0 To Me.NumberOfExercises - 1
                ' Each exercise gets the value set with the same index and records that index.
                exercise = New LineGraphsExercise(ValueSets(num))
                exercise.ExerciseIndex = num
                Items.Add(exercise)
            Next

        End Sub

        ''' <summary>
        '''     Create rectangles for exercises
        ''' </summary>
        Sub CreateStructure()
            ' The cast requires every item in Items to be a LineGraphsExercise, as CreateExercises
            ' creates them.
            For Each item As Items.Item In Items
                Dim exercise As LineGraphsExercise = CType(item, LineGraphsExercise)
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        '''     Refresh rectangles for exercises
        ''' </summary>
        Sub RefreshStructure()
            ' The first pass pushes the font, colors, graph size, titles and graph colors into
            ' every exercise, and sets its number formatting.
            For Each item As Items.Item In Items
                Dim exercise As LineGraphsExercise = CType(item, LineGraphsExercise)
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor,
                              Appearance.MyKeyColor, GraphWidth, GraphHeight,
                              GraphTitle, YAxisTitle, XAxisTitle,
                              GraphBackgroundColor, GraphLineColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            ' Dimensions are calculated in a second pass, after every exercise has received its
            ' formatting.
            For Each item As Items.Item In Items
                Dim exercise As LineGraphsExercise = CType(item, LineGraphsExercise)
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' The base class applies the color change first. Only the GraphLines choice also updates
        ''' GraphLineColor here.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(applyChangeTo As Enumerations.ColorChangeEnumeration, newColor As Color)
            MyBase.ApplyColorChange(applyChangeTo, newColor)

            If applyChangeTo = Enumerations.ColorChangeEnumeration.GraphLines Then
                Me.GraphLineColor = newColor
            End If
        End Sub

        ''' <summary>
        ''' Writes an element named by ElementName that contains the General properties, then the
        ''' base-class content, then a ValueSets element with one child per value set. ReadElement
        ''' expects this same structure.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'write the opening node
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            'write properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            'Write ValueSets

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As LineGraphsValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            ' The first WriteEndElement closes ValueSets and the second closes this set's own
            ' element, so they must pair with the two WriteStartElement calls in reverse order.
            writer.WriteEndElement()

            'close the node
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Saves only the General properties and the base-class options, without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'write properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Restores the General properties, then reads every element child of the first ValueSets
        ''' element found at or below the current node. Each value set is given an iterator over its
        ''' own children.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return

            XmlUtilities.ReadProperties(iterator, Me, "General")

            Dim valueSetsIterator As XPathNodeIterator _
            = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

            valueSetsIterator.MoveNext()

            valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)

            ' Restored value sets are added to the existing collection, which SetupAfterOpen then
            ' turns into exercises.
            If valueSetsIterator.Count > 0 Then
                Do While valueSetsIterator.MoveNext
                    Dim valueSet As New LineGraphsValueSet
                    Dim valueIterator As XPathNodeIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)

                    valueSet.ReadXml(valueIterator)

                    Me.ValueSets.Add(valueSet)
                Loop
            End If

            ' Base-class reading runs last, after this class's properties and value sets.
            MyBase.ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' Options counterpart of ReadElement: it reads the General properties, then the base-class
        ''' options.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Only items that are exercises and really are LineGraphsExercise are edited, through
        ''' their own Edit. Any other item, or Nothing, returns False.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item Is Nothing Then Return False

            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As LineGraphsExercise = TryCast(item, LineGraphsExercise)
                If exercise IsNot Nothing Then
                    Return exercise.Edit()
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Opens the label editor on the current labels. On OK the dialog's collection replaces the
        ''' label list and the whole set is regenerated, because the label count and names decide
        ''' the data points.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean

            Using dialog As New DataItemsEditor(DataLabels)

                Dim dr As DialogResult = dialog.ShowDialog()

                If dr = DialogResult.OK Then
                    _dataLabels = dialog.DataLabels
                    ExerciseSetGenerate()
                    Return True
                Else
                    Return False
                End If
            End Using

        End Function

        ''' <summary>
        ''' MemberwiseClone copies every field, so the value sets and progression flags are replaced
        ''' with copies below. _dataLabels is not replaced and stays shared with the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'Clone base-class fields
            Dim clonedExerciseSet As LineGraphs = DirectCast(Me.MemberwiseClone(), LineGraphs)

            'clone reference types
            clonedExerciseSet._valueSets = DirectCast(Me.ValueSets.Clone(), MyCollections.TCollection(Of LineGraphsValueSet))
            ' A new GraphProgressions with the same five flags keeps later checkbox changes on the
            ' clone from reaching the original.
            clonedExerciseSet._graphProgressions = New GraphProgressions With {
                .Random = _graphProgressions.Random,
                .Arc = _graphProgressions.Arc,
                .ReverseArc = _graphProgressions.ReverseArc,
                .Ascending = _graphProgressions.Ascending,
                .Descending = _graphProgressions.Descending}


            'Send back to Exerciseset base for cloning and cast as needed
            clonedExerciseSet = DirectCast(Clone(clonedExerciseSet), LineGraphs)

            'Return the completely cloned exerciseset
            Return clonedExerciseSet
        End Function
    End Class

End Namespace
