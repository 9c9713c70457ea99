' Builds a worksheet exercise set of bar graphs whose bar heights are drawn at random within a
' configured range and shaped by a chosen progression. BarGraphs holds the settings, the x-axis
' data labels and the generated value sets. GenerateNewData fills ValueSets, CreateExercises wraps
' each value set in a BarGraphsExercise, and CreateStructure and RefreshStructure build, format
' and measure each exercise's graph and table. ValueSets must hold at least NumberOfExercises
' entries before CreateExercises runs, so generation, or on open the value sets read by
' ReadElement, has to come first. Settings and value sets are saved as XML, while exercises are
' rebuilt from them rather than written.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.VisualBasic.CompilerServices
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MakeABarGraph.MakeBarGraphUtilities
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid


Namespace MakeABarGraph
    ''' <summary>
    ''' Exercise set whose data lives in ValueSets and DataLabels; its Items hold one
    ''' BarGraphsExercise per value set, rebuilt whenever the data is regenerated or a document is
    ''' opened.
    ''' </summary>
    Public Class BarGraphs
        Inherits DocData.ExerciseSet

#Region "Public Members"

        ''' <summary>
        ''' One value set per exercise, indexed by exercise number; GenerateNewData clears and
        ''' refills it, and ReadElement adds to it when loading.
        ''' </summary>
        Private _valueSets As New TCollection(Of BarGraphsValueSet)
        ''' <summary>
        ''' X-axis labels; each one becomes one bar in every generated value set, so the label count
        ''' sets the bar count.
        ''' </summary>
        Private _dataLabels As New TCollection(Of DataLabel)

        Public ReadOnly Property ValueSets As TCollection(Of BarGraphsValueSet)
            Get
                Return _valueSets
            End Get
        End Property


        Public ReadOnly Property DataLabels As TCollection(Of DataLabel)
            Get
                Return _dataLabels
            End Get
        End Property


        ''' <summary>
        ''' Upper bound handed to GenerateNewData as max; the property grid tags it
        ''' ExerciseSetGenerate, so changing it produces new data.
        ''' </summary>
        Private _rangeHigh As Integer = 100
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)>
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get
            Set
                _rangeHigh = Value
            End Set
        End Property


        ''' <summary>
        ''' Lower bound handed to GenerateNewData as min, after CheckMinValue has compared it with
        ''' RangeHigh.
        ''' </summary>
        Private _rangeLow As Integer = 10
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)>
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get
            Set
                _rangeLow = Value
            End Set
        End Property


        ''' <summary>
        ''' Flags for which bar-height shapes may be picked; AcquireProgressionList turns the flags
        ''' into the codes that GenerateNewData switches on.
        ''' </summary>
        Private _graphProgressions As New GraphProgressions
        Public Property GraphProgressions As GraphProgressions
            Get
                Return _graphProgressions
            End Get
            Set(value As GraphProgressions)
                _graphProgressions = value
            End Set
        End Property


        ''' <summary>
        ''' Becomes ScaleEnd of every generated value set, while ScaleStart is always 0; it does not
        ''' limit the generated values, which come from RangeLow and RangeHigh.
        ''' </summary>
        Private _scaleTopValue As Integer = 100
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 1000)>
        Public Property ScaleTopValue As Integer
            Get
                Return _scaleTopValue
            End Get
            Set
                _scaleTopValue = Value
            End Set
        End Property


        ''' <summary>
        ''' Copied into each value set; GenerateNewData raises any value below 3 to 3 before use,
        ''' matching the validator's minimum.
        ''' </summary>
        Private _gridLines As Integer = 11

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 3, 21)>
        Public Property GridLines As Integer
            Get
                Return _gridLines
            End Get
            Set
                _gridLines = Value
            End Set
        End Property


        ''' <summary>
        ''' Passed to each graph's Refresh; the grid row describes the unit as hundredths of an
        ''' inch, so the default of 300 means 3 inches.
        ''' </summary>
        Private _graphWidth As Integer = 300

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
        Public Property GraphWidth As Integer
            Get
                Return _graphWidth
            End Get
            Set
                _graphWidth = Value
            End Set
        End Property


        Private _graphHeight As Integer = 300

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)>
        Public Property GraphHeight As Integer
            Get
                Return _graphHeight
            End Get
            Set
                _graphHeight = Value
            End Set
        End Property


        ''' <summary>
        ''' Exists only to carry the "Edit Data Labels" row in the property grid, where it gets an
        ''' edit button.
        ''' </summary>
        Private _editDataItems As String = String.Empty
        <TypeConverter(GetType(ConverterGeneric))>
        Public Property EditDataItems() As String
            Get
                Return _editDataItems
            End Get
            Set(value As String)
                ' Whatever is assigned, the stored value stays an empty string.
                value = String.Empty
                _editDataItems = value
            End Set
        End Property


        Private _graphTitle As String = "Graph Title"
        <Browsable(True)>
        Public Property GraphTitle As String
            Get
                Return _graphTitle
            End Get
            Set
                _graphTitle = Value
            End Set
        End Property


        Private _yAxisTitle As String = "Y-Axis Title"

        <Browsable(True)>
        Public Property YAxisTitle As String
            Get
                Return _yAxisTitle
            End Get
            Set
                _yAxisTitle = Value
            End Set
        End Property


        Private _xAxisTitle As String = "X-Axis Title"

        <Browsable(True)>
        Public Property XAxisTitle As String
            Get
                Return _xAxisTitle
            End Get
            Set
                _xAxisTitle = Value
            End Set
        End Property


        Private _graphBackgroundColor As Color = Color.White

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor>
        Public Property GraphBackgroundColor As Color
            Get
                Return _graphBackgroundColor
            End Get
            Set
                _graphBackgroundColor = Value
            End Set
        End Property


        Private _graphLineColor As Color = Color.Black

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor>
        Public Property GraphLineColor As Color
            Get
                Return _graphLineColor
            End Get
            Set
                _graphLineColor = Value
            End Set
        End Property


        ''' <summary>
        ''' Fills the property grid between the base GetInitialProperties and GetFinalProperties
        ''' calls, using three subcategories. Rows tagged ExerciseSetGenerate (range, scale top,
        ''' grid lines) change the data and so trigger regeneration, while rows tagged Refresh
        ''' (colors, titles, size) only change formatting.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException(NameOf(propGrid))
            End If
            Dim enumerator As PropertyEnumerator = Nothing
            Dim propertyEnumerator As PropertyEnumerator = Nothing
            Dim lastProperty As PropertyEnumerator = Nothing
            enumerator = GetInitialProperties(propGrid)
            propertyEnumerator = propGrid.AppendSubCategory(enumerator, 1, "Graph Data")
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 12, "Edit Data Labels", Me, "EditDataItems", "")
            lastProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            lastProperty.Property.ImageIndex = 0
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty.Property.Comment = "Opens the data labels editor to add or edit labels for the x axis."
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Data High", Me, "RangeHigh", "")
            lastProperty.Property.Comment = "Sets the high end of the data values range for the y axis. Valid values: 1 to 1000"
            lastProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Data Low", Me, "RangeLow", "")
            lastProperty.Property.Comment = "Sets the low end of the data values range for the y axis. Valid values: 1 to 1000"
            lastProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Scale Top Value", Me, "ScaleTopValue", "")
            lastProperty.Property.Comment = "Sets the top end of the scale for the y axis. Valid values: 10 to 1000"
            lastProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 4, "Graph Lines", Me, "GridLines", "")
            lastProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            lastProperty.Property.Comment = "Determines the number of horizontal grid lines in the graph. Range 3 to 21."
            lastProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Graph Background Color", Me, "GraphBackgroundColor", "")
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty.Property.Comment = "The color used to display the background of the graph. Press the ellipsis button to display the color selection dialog."
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Graph Line Color", Me, "GraphLineColor", "")
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty.Property.Comment = "The color used to display the graph lines. Press the ellipsis button to display the color selection dialog."
            ' GraphProgressions appends its own rows under the same "Graph Data" subcategory
            ' before the "Titles" subcategory begins.
            Me.GraphProgressions.GetProperties(propGrid, propertyEnumerator)
            propertyEnumerator = propGrid.AppendSubCategory(enumerator, 1, "Titles")
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Graph Title", Me, "GraphTitle", "")
            lastProperty.Property.Comment = "Sets the title of the graph."
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "Y-Axis Title", Me, "YAxisTitle", "")
            lastProperty.Property.Comment = "Sets the title of the y-axis."
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 1, "X-Axis Title", Me, "XAxisTitle", "")
            lastProperty.Property.Comment = "Sets the title of the x-axis."
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            propertyEnumerator = propGrid.AppendSubCategory(enumerator, 1, "Graph Size")
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 5, "Width", Me, "GraphWidth", "")
            lastProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty.Property.Comment = "Sets the width of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            lastProperty = propGrid.AppendProperty(propertyEnumerator, 5, "Height", Me, "GraphHeight", "")
            lastProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            lastProperty.Property.Tag = PropertyTagEnumeration.Refresh
            lastProperty.Property.Comment = "Sets the height of the graph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' ElementName set here becomes the XML element written by WriteElement. Labels are loaded
        ''' at construction, so a new set already has its x-axis labels before any data is
        ''' generated.
        ''' </summary>
        Public Sub New()
            ElementName = "MakeABarGraph.BarGraphs"
            Name = "Bar Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            NumberOfExercises = 1
            LoadDataItems()
        End Sub

        ''' <summary>
        ''' Order matters: new values must exist before exercises are created from them, and each
        ''' exercise needs its value set before CreateStructure builds its graph and table.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After a load, ValueSets already holds the read value sets, so exercises are rebuilt from
        ''' them instead of generating new data. RefreshStructure runs before the base call so sizes
        ''' are known first.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Reapplies fonts, colors, titles and sizes to the existing exercises without touching the
        ''' data.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

#End Region

        ''' <summary>
        ''' Reads x-axis labels from the configured label file and falls back to GetDefaultItems in
        ''' four cases: empty path, unreadable document, wrong data file type, or a file that yields
        ''' no labels.
        ''' </summary>
        Private Sub LoadDataItems()
            Dim filePath As String = FileUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.MyFilePaths.BarGraphDataLabelsFilePath)
            If filePath = String.Empty Then
                _dataLabels = GetDefaultItems()
                Return
            End If

            Dim xmlDoc As New XmlDocument
            xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
            If xmlDoc Is Nothing Then
                _dataLabels = GetDefaultItems()
            Else
                Dim objNav As XPathNavigator = xmlDoc.CreateNavigator
                If XmlUtilities.DataFileTypeIsMatch(objNav, "BarGraphDataLabels") = False Then
                    _dataLabels = GetDefaultItems()
                    Return
                End If

                ' Takes the first DataLabels element in the document's namespace, then iterates
                ' over its element children, each read as one DataLabel.
                Dim xmlIterator As XPathNodeIterator = objNav.SelectDescendants("DataLabels", "http://www.zallalor.com", True)
                xmlIterator.MoveNext()
                xmlIterator = xmlIterator.Current.SelectChildren(XPathNodeType.Element)
                If xmlIterator.Count > 0 Then
                    Do While xmlIterator.MoveNext()
                        Dim label As New DataLabel
                        label.ReadXml(xmlIterator)
                        ' Adds to the collection created by the field initializer; any of the
                        ' default collections assigned above replaces that collection entirely.
                        DataLabels.Add(label)
                        ' Steps the current node back up one level after ReadXml has read from it.
                        xmlIterator.Current.MoveToParent()
                    Loop
                End If
                If DataLabels.Count = 0 Then
                    _dataLabels = GetDefaultItems()
                End If
            End If
        End Sub


        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Fills ValueSets with NumberOfExercises new value sets, one bar per data label, shaped by
        ''' a progression picked at random from the enabled ones. The VB local variables localValue
        ''' and plusMinus are declared without initializers inside the loop, so they keep their
        ''' values from the previous pass, and each bar is computed from the one before it.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim min As Integer = RangeLow
            Dim max As Integer = RangeHigh
            If GridLines < 3 Then
                GridLines = 3
            End If
            min = CheckMinValue(min, max)
            ' Guarantees at least one bar, so the label count used as a divisor below is never
            ' zero.
            If DataLabels.Count = 0 Then
                Dim label As New DataLabel
                label.Name = "My Data Label"
                DataLabels.Add(label)
            End If


            Dim progressionList As List(Of Integer) = AcquireProgressionList()
            ' A third of the range. firstHigh is drawn from the bottom third and firstLow from the
            ' top third. For example, with min 10 and max 100, nudge is 30, firstHigh comes from
            ' around 10 to 40 and firstLow from around 70 to 100.
            Dim nudge As Integer = (max - min) \ 3
            Dim firstHigh As Integer = MyRandom.Next(min, min + nudge)
            Dim firstLow As Integer = MyRandom.Next(max - nudge, max + 1)
            ' Index of the arc's turning point, taken from half the label count and passed through
            ' RoundToNextWholeNumber.
            Dim firstMid As Integer = CType(RoundToNextWholeNumber(DataLabels.Count / 2), Integer)

            ValueSets.Clear()
            For i As Integer = 0 To NumberOfExercises - 1
                Dim valueSet As BarGraphsValueSet
                valueSet = New BarGraphsValueSet
                valueSet.ScaleStart = 0
                valueSet.ScaleEnd = ScaleTopValue
                valueSet.GridLines = GridLines
                ' One progression code per exercise, so every bar in a graph follows the same
                ' shape.
                Dim progression As Integer = progressionList(MyRandom.Next(progressionList.Count))
                For j As Integer = 0 To DataLabels.Count - 1
                    Dim value As New BarGraphValue
                    Dim plusMinus As Integer
                    Dim localValue As Integer
                    Select Case progression
                        ' Arc rises from firstHigh to a peak around firstMid, then falls. Up to
                        ' the turn, each step adds up to (firstLow - firstHigh) divided by the
                        ' bars left before firstMid. For example, with firstHigh 20, firstLow 80
                        ' and firstMid 3, bar 1 gets a step of 60 \ 2 = 30. The bars just before,
                        ' at and just after the turn use half steps, and every step is at least 1.
                        Case 0 'arc
                            If j = 0 Then
                                localValue = firstHigh
                            ElseIf j = CType(firstMid - 1, Integer) Then
                                plusMinus = (firstLow - firstHigh) \ (firstMid - j)
                                plusMinus \= 2
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                ' Rises from the previous bar and is capped at max. Here j =
                                ' firstMid - 1, so the divisor is 1.
                                localValue = MyRandom.Next(localValue, localValue + plusMinus + 1)
                                If localValue > max Then
                                    localValue = max
                                End If
                            ElseIf j = firstMid Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                plusMinus \= 2
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue, localValue + plusMinus + 1)
                                If localValue > max Then
                                    localValue = max
                                End If
                            ElseIf j = firstMid + 1 Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                plusMinus \= 2
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                ' First falling bar: moves down from the previous value and is
                                ' clamped at min.
                                localValue = MyRandom.Next(localValue - plusMinus, localValue)
                                If localValue < min Then
                                    localValue = min
                                End If
                            ElseIf j > firstMid Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue - plusMinus, localValue)
                                If localValue < min Then
                                    localValue = min
                                End If
                            Else
                                ' Only reached when j is below firstMid - 1, so firstMid - j is at
                                ' least 2 and the division cannot be by zero.
                                plusMinus = (firstLow - firstHigh) \ (firstMid - j)
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue, localValue + plusMinus + 1)
                                If localValue > max Then
                                    localValue = max
                                End If
                            End If
                        ' Mirror of the arc: starts at firstLow, falls toward a low point around
                        ' firstMid, then rises again. Downward moves are clamped at min and upward
                        ' moves at max.
                        Case 1 'reverse arc
                            If j = 0 Then
                                localValue = firstLow
                            ElseIf j = CType(firstMid - 1, Integer) Then
                                plusMinus = (firstLow - firstHigh) \ (firstMid - j)
                                plusMinus \= 2
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue - plusMinus, localValue)
                                If localValue < min Then
                                    localValue = min
                                End If
                            ElseIf j = firstMid Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                plusMinus \= 2
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue - plusMinus, localValue)
                                If localValue < min Then
                                    localValue = min
                                End If
                            ElseIf j = firstMid + 1 Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                plusMinus \= 2
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue, localValue + plusMinus + 1)
                                If localValue > max Then
                                    localValue = max
                                End If
                            ElseIf j > firstMid Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue, localValue + plusMinus + 1)
                                If localValue > max Then
                                    localValue = max
                                End If
                            Else
                                plusMinus = (firstLow - firstHigh) \ (firstMid - j)
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue - plusMinus, localValue)
                                If localValue < min Then
                                    localValue = min
                                End If
                            End If
                        ' Rises from firstHigh. Each step is up to the remaining distance to
                        ' firstLow divided by the bars left. The step is computed before the j = 0
                        ' test, but the first bar then ignores it and is set to firstHigh.
                        Case 2 'ascending
                            plusMinus = (firstLow - localValue) \ (DataLabels.Count - j)
                            If plusMinus < 1 Then
                                plusMinus = 1
                            End If
                            If j = 0 Then
                                localValue = firstHigh
                            Else
                                ' For example, previous value 30, firstLow 80 and three bars left
                                ' give a step of 50 \ 3 = 16, so this bar is drawn upward from 30
                                ' and capped at max.
                                localValue = MyRandom.Next(localValue, localValue + plusMinus + 1)
                                If localValue > max Then
                                    localValue = max
                                End If
                            End If
                        ' Falls from firstLow toward firstHigh. Each step is the current distance
                        ' to firstHigh divided by the bars left, with one extra unit of room on
                        ' the low side, and the result is clamped at min.
                        Case 3 'descending
                            If j = 0 Then
                                plusMinus = (firstLow - firstHigh) \ (DataLabels.Count - j)
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = firstLow
                            Else
                                plusMinus = (localValue - firstHigh) \ (DataLabels.Count - j)
                                If plusMinus < 1 Then
                                    plusMinus = 1
                                End If
                                localValue = MyRandom.Next(localValue - plusMinus - 1, localValue)
                                If localValue < min Then
                                    localValue = min
                                End If
                            End If
                            Exit Select
                        Case 4 'random
                            ' No shaping: each bar is drawn independently between min and max.
                            localValue = MyRandom.Next(min, max)
                            Exit Select
                        Case Else
                            localValue = MyRandom.Next(min, max)
                            Exit Select
                    End Select
                    ' Bars pair a label name with its generated height, in label order.
                    value.YValue = localValue
                    value.XValue = DataLabels(j).Name
                    valueSet.Values.Add(value)
                Next
                ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' Maps each enabled flag to the code used by the Select Case in GenerateNewData (0 arc, 1
        ''' reverse arc, 2 ascending, 3 descending, 4 random). If no flag is set, 4 is used so the
        ''' list is never empty for the random pick.
        ''' </summary>
        Private Function AcquireProgressionList() As List(Of Integer)
            Dim list As New List(Of Integer)
            If Me.GraphProgressions.Arc Then
                list.Add(0)
            End If
            If Me.GraphProgressions.ReverseArc Then
                list.Add(1)
            End If
            If Me.GraphProgressions.Ascending Then
                list.Add(2)
            End If
            If Me.GraphProgressions.Descending Then
                list.Add(3)
            End If
            If Me.GraphProgressions.Random Then
                list.Add(4)
            End If
            If list.Count = 0 Then
                list.Add(4)
            End If
            Return list
        End Function

        ''' <summary>
        ''' Replaces all items. ValueSets(i) must exist for each exercise index, so this needs
        ''' ValueSets to hold at least NumberOfExercises entries.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim exercise As BarGraphsExercise
            For i As Integer = 0 To NumberOfExercises - 1
                exercise = New BarGraphsExercise(ValueSets(i))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Builds each exercise's graph and table from its value set. Exercises are found by
        ''' casting Items, so Items must contain only BarGraphsExercise entries.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As BarGraphsExercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Two passes. Every exercise is formatted and numbered first, and only then measured,
        ''' because CalculateDimensions reads the graph and table sizes that the format pass sets.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exercise As BarGraphsExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GraphWidth, GraphHeight, GraphTitle, YAxisTitle, XAxisTitle, GraphBackgroundColor, GraphLineColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As BarGraphsExercise In Items
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' The base class handles its own color targets first; only the GraphLines target also sets
        ''' this set's line color.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
            MyBase.ApplyColorChange(applyChangeTo, newColor)
            If applyChangeTo = ColorChangeEnumeration.GraphLines Then
                GraphLineColor = newColor
            End If
        End Sub

        ''' <summary>
        ''' Writes one element named by ElementName holding the "General" properties, the base class
        ''' data, and a ValueSets wrapper with one child per value set. ReadElement expects the same
        ''' layout. Exercises themselves are not written and are rebuilt on open.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As BarGraphsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Saves settings only, without generated values, for reuse as options.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Mirrors WriteElement: reads the "General" properties, then each child of the first
        ''' ValueSets element as one value set, passing its child elements to ReadXml. Read value
        ''' sets are added to any already in ValueSets.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")
            Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext()
                    Dim valueSet As New BarGraphsValueSet
                    Dim currentIterator As XPathNodeIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(currentIterator)
                    ValueSets.Add(valueSet)
                Loop
            End If
            MyBase.ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' Restores settings only; value sets and labels are left as they are.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub


        ''' <summary>
        ''' Passes exercise items to their own Edit, which for these exercises shows a message and
        ''' returns False; anything else returns False at once.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean
            If item Is Nothing Then Return False
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As BarGraphsExercise = TryCast(item, BarGraphsExercise)
                If exercise IsNot Nothing Then
                    Return exercise.Edit()
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opens the label editor on the current labels. On OK the edited collection replaces the
        ''' old one and the whole set is regenerated, so the number of bars follows the new label
        ''' count. Returns True only in that case.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Using editor As New DataItemsEditor(DataLabels)
            Dim result As DialogResult = editor.ShowDialog()
            If result = DialogResult.OK Then
                _dataLabels = editor.DataLabels
                ExerciseSetGenerate()
                Return True
            Else
                Return False
            End If
            End Using
        End Function


        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references, so the copy is given its own value set collection
            ' and shape settings here. Other reference fields, such as the labels, start out shared
            ' with the source unless Clone(item) replaces them.
            Dim item As BarGraphs = CType(MemberwiseClone(), BarGraphs)
            item._valueSets = CType(ValueSets.Clone(), TCollection(Of BarGraphsValueSet))
            item._graphProgressions = New GraphProgressions With {
                .Random = _graphProgressions.Random,
                .Arc = _graphProgressions.Arc,
                .ReverseArc = _graphProgressions.ReverseArc,
                .Ascending = _graphProgressions.Ascending,
                .Descending = _graphProgressions.Descending}
            ' Finishes the copy through the base Clone overload, which receives the partly built
            ' copy.
            item = CType(Clone(item), BarGraphs)
            Return item
        End Function
    End Class

    ''' <summary>
    ''' One graph exercise: a bar graph plus its companion table, both built from the same value set
    ''' and laid out side by side after the exercise number.
    ''' </summary>
    Public Class BarGraphsExercise
        Inherits Exercise

        Private _graph As New BarGraph
        Public Property Graph As BarGraph
            Get
                Return _graph
            End Get
            Set(value As BarGraph)
                _graph = value
            End Set
        End Property


        Private _table As New BarGraphTable
        Public Property Table As BarGraphTable
            Get
                Return _table
            End Get
            Set(value As BarGraphTable)
                _table = value
            End Set
        End Property

        ''' <summary>
        ''' Set by the constructor from the owning set's ValueSets; shared with that collection
        ''' rather than copied.
        ''' </summary>
        Private _valueSet As BarGraphsValueSet

        Public Property ValueSet As BarGraphsValueSet
            Get
                Return _valueSet
            End Get
            Set(value As BarGraphsValueSet)
                _valueSet = value
            End Set
        End Property

#Region "Public Members"

        Public Sub New(newValueSet As BarGraphsValueSet)
            ValueSet = newValueSet
        End Sub

        ''' <summary>
        ''' Hides the base member, so it only runs when called through a BarGraphsExercise
        ''' reference, as BarGraphs.CreateStructure does.
        ''' </summary>
        Public Shadows Sub CreateStructure()
            Graph.Build(ValueSet)
            Table.Build(ValueSet)
        End Sub

        ''' <summary>
        ''' A missing font falls back to a 12-point sans-serif font. The table gets a fixed 300 in
        ''' place of the configured graph size and no key color.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, graphWidth As Integer, graphHeight As Integer, graphTitle As String, yAxisTitle As String, xAxisTitle As String, graphBackgroundColor As Color, graphLineColor As Color)
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12)
            End If
            Graph.Refresh(font, color, keyColor, graphWidth, graphHeight, graphTitle, yAxisTitle, xAxisTitle, graphBackgroundColor, graphLineColor)
            Table.Refresh(font, color, 300, graphBackgroundColor, graphTitle, yAxisTitle, xAxisTitle, graphLineColor)
        End Sub

        ''' <summary>
        ''' Layout is number area, 4 units, graph, 20 units, table. For example, graph 300, table
        ''' 150 and a numbering area of 30 give InnerWidth 470 and OuterWidth 504. Height is the
        ''' taller of graph and table.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerWidth = Graph.Width + 20 + Table.Width
            OuterWidth = InnerWidth + 4 + ExerciseNumberingAreaWidth
            If Graph.Height > Table.Height Then
                InnerHeight = Graph.Height
            Else
                InnerHeight = Table.Height
            End If
        End Sub

        ''' <summary>
        ''' Uses the same 4- and 20-unit gaps as CalculateDimensions; the two must change together
        ''' or the measured width no longer matches the placement.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
            Table.SetLocationLeft(Graph.Left + Graph.Width + 20)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Graph.SetLocationTop(top)
            ' Places the table one table row above the graph's grid top.
            Table.SetLocationTop(Graph.GridTop - Table.RowHeight)
        End Sub

        ''' <summary>
        ''' Only the graph receives key color changes; the table is never given a key color.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Graph.ApplyKeyColorChange(keyColor)
        End Sub

        Public Overrides Function Edit() As Boolean
            ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireFormattedSolution() As String
            Return Nothing
        End Function

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)
            Table.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)
            Table.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' The number label, graph and table are cloned, but the value set reference is copied as
        ''' is, so the copy shares it with the source.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim item As BarGraphsExercise = CType(MemberwiseClone(), BarGraphsExercise)
            item.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
            item.Graph = CType(Graph.Clone(), BarGraph)
            item.Table = CType(Table.Clone(), BarGraphTable)
            Return item
        End Function

        ''' <summary>
        ''' Every part uses the same offsets and zoom, because each keeps its own absolute position
        ''' set by SetLocationLeft and SetLocationTop.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        ''' <summary>
        ''' Exercises are not written individually; BarGraphs saves the value sets and rebuilds
        ''' exercises from them.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

    Friend Module MakeBarGraphUtilities

        ''' <summary>
        ''' Returns a new collection of five fruit labels on each call, so callers may replace or
        ''' change it without affecting later defaults.
        ''' </summary>
        Public Function GetDefaultItems() As TCollection(Of DataLabel)
            Dim tmcItems As New TCollection(Of DataLabel)
            Dim item As New DataLabel
            item.Name = "Peaches"
            tmcItems.Add(item)
            item = New DataLabel
            item.Name = "Apples"
            tmcItems.Add(item)
            item = New DataLabel
            item.Name = "Pears"
            tmcItems.Add(item)
            item = New DataLabel
            item.Name = "Oranges"
            tmcItems.Add(item)
            item = New DataLabel
            item.Name = "Plums"
            tmcItems.Add(item)
            Return tmcItems
        End Function
    End Module
End Namespace
