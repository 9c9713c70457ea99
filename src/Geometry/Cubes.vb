' Generates and manages a set of counting-cubes volume exercises, each a stack of unit cubes built
' from randomly drawn heights, widths and depths within the configured ranges. GenerateNewData
' fills ValueSets with one CubesValueSet per exercise, each holding a CubeStackDesign built by
' StackDesign1, 2 or 3 according to TaskDifficulty. SetSolutions computes each set's answer,
' CreateExercises wraps each set in a CubesExercise in Items, and CreateStructure and
' RefreshStructure build and format the exercises. ValueSets is the shared state: CreateExercises
' rebuilds Items from it, WriteElement saves it and ReadElement restores it. After loading,
' SetupAfterOpen rebuilds the exercises from the stored sets instead of generating new ones, so a
' reopened document keeps its figures.
Option Explicit On
Option Strict On

Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.Utilities
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports VisualHint.SmartPropertyGrid

Namespace Geometry

    Public Class Cubes
        Inherits DocData.ExerciseSet

        'Value sets
        Private _valueSets As New MyCollections.TCollection(Of CubesValueSet)
        ''' <summary>
        ''' Holds one value set per generated exercise, in exercise order; CreateExercises builds
        ''' Items from it by position, IsDuplicate checks new designs against it, and WriteElement
        ''' and ReadElement save and restore it.
        ''' </summary>
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of CubesValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        'Task difficulty
        Private _taskDifficulty As CubesTaskDifficultyEnumeration = CubesTaskDifficultyEnumeration.Level2
        ''' <summary>
        ''' Chooses which stack builder GenerateNewData uses: Level1 builds a single block, Level2
        ''' builds a base plus a second block whose footprint is taken out of the base outline, and
        ''' Level3 does the same with cutouts. Any other value falls back to the single block, and
        ''' the default is Level2.
        ''' </summary>
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Level 1", "Level 2", "Level 3")> _
        Public Property TaskDifficulty() As CubesTaskDifficultyEnumeration
            Get
                Return _taskDifficulty
            End Get
            Set(ByVal Value As CubesTaskDifficultyEnumeration)
                _taskDifficulty = Value
            End Set
        End Property

        'Cube size
        Private _Cubesize As Integer = 25
        ''' <summary>
        ''' The grid validator limits the cube size to 10 through 40. Only RefreshStructure reads
        ''' this value, so changing it reformats the exercises without needing new data.
        ''' </summary>
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 10, 40)> _
        Public Property Cubesize() As Integer
            Get
                Return _Cubesize
            End Get
            Set(ByVal Value As Integer)
                _Cubesize = Value
            End Set
        End Property

        'Unit label
        Private _unitLabel As String = "cubic units"
        ''' <summary>
        ''' Like Cubesize, this text reaches the exercises only through RefreshStructure.
        ''' </summary>
        <Browsable(True)> _
        Public Property UnitLabel() As String
            Get
                Return _unitLabel
            End Get
            Set(ByVal Value As String)
                _unitLabel = Value
            End Set
        End Property

        'Height range
        Private _heightRangeHigh As Integer = 8
        ''' <summary>
        ''' The grid limits this bound to 1 through 12. GenerateNewData draws each stack's total
        ''' height between HeightRangeLow and this value.
        ''' </summary>
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 12)> _
        Public Property HeightRangeHigh() As Integer
            Get
                Return _heightRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _heightRangeHigh = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter does not check the low bound against the high bound; GenerateNewData passes
        ''' both bounds through CheckMinValue before drawing.
        ''' </summary>
        Private _heightRangeLow As Integer = 4
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 12)> _
        Public Property HeightRangeLow() As Integer
            Get
                Return _heightRangeLow
            End Get
            Set(ByVal Value As Integer)
                _heightRangeLow = Value
            End Set
        End Property

        'Depth range
        Private _depthRangeHigh As Integer = 4
        ''' <summary>
        ''' The depth bounds are limited to 1 through 8, which is narrower than the 1 through 12
        ''' allowed for height and width.
        ''' </summary>
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 8)> _
        Public Property DepthRangeHigh() As Integer
            Get
                Return _depthRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _depthRangeHigh = Value
            End Set
        End Property

        Private _depthRangeLow As Integer = 2
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 8)> _
        Public Property DepthRangeLow() As Integer
            Get
                Return _depthRangeLow
            End Get
            Set(ByVal Value As Integer)
                _depthRangeLow = Value
            End Set
        End Property

        'Width range
        Private _widthRangeHigh As Integer = 8
        ''' <summary>
        ''' Only GenerateNewData reads the width bounds, as it does the other range bounds. Existing
        ''' exercises keep their sizes until new data is generated.
        ''' </summary>
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 12)> _
        Public Property WidthRangeHigh() As Integer
            Get
                Return _widthRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _widthRangeHigh = Value
            End Set
        End Property

        Private _widthRangeLow As Integer = 2
        <Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 12)> _
        Public Property WidthRangeLow() As Integer
            Get
                Return _widthRangeLow
            End Get
            Set(ByVal Value As Integer)
                _widthRangeLow = Value
            End Set
        End Property

        'Get properties
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            ' Builds the editing grid for this set: the base class's initial entries come first,
            ' then the cubes options, then whatever GetFinalProperties appends.
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim pe1 As PropertyEnumerator = Nothing
            Dim pe2 As PropertyEnumerator = Nothing
            Dim pe3 As PropertyEnumerator = Nothing

            ' pe1 is the parent entry returned by the base class, and every property and
            ' subcategory here is appended under it. Each of the three subcategories (pe2) is in
            ' turn the parent of its own Range High and Range Low entries (pe3).
            pe1 = GetInitialProperties(propGrid)

            'Challenge Level
            pe2 = propGrid.AppendProperty(pe1, 3, "Challenge Level", Me, "TaskDifficulty", "")
            pe2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe2.Property.Value.Look = New PropertyRadioButtonLook
            ' Makes the row tall enough for one radio button per displayed value, which gives
            ' three rows for the three levels named in TaskDifficulty's display attribute.
            pe2.Property.HeightMultiplier = pe2.Property.Value.GetDisplayedValues.Length
            pe2.Property.Comment = "Sets the level of difficulty for this activity."
            ' Tags sort the edits into two groups. TaskDifficulty and the six range bounds, which
            ' only GenerateNewData reads, are tagged ExerciseSetGenerate. Cubesize and UnitLabel,
            ' which only RefreshStructure reads, are tagged Refresh.
            pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Cube Size
            pe2 = propGrid.AppendProperty(pe1, 5, "Cube Size", Me, "Cubesize", "")
            pe2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe2.Property.Tag = PropertyTagEnumeration.Refresh
            pe2.Property.Comment = "Sets the size of the cubic units in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 10 to 40."

            'Answer Unit Text
            pe2 = propGrid.AppendProperty(pe1, 1, "Answer Unit Text", Me, "UnitLabel", "")
            pe2.Property.Comment = "Sets the answer unit text."
            pe2.Property.Tag = PropertyTagEnumeration.Refresh

            'Height
            pe2 = propGrid.AppendSubCategory(pe1, 1, "Height (in cubic units)")

            '   High
            pe3 = propGrid.AppendProperty(pe2, 4, "Range High", Me, "HeightRangeHigh", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the high end of the value range. Valid range: 1 to 12."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            '   Low
            pe3 = propGrid.AppendProperty(pe2, 4, "Range Low", Me, "HeightRangeLow", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the low end of the value range. Valid range: 1 to 12."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Width
            pe2 = propGrid.AppendSubCategory(pe1, 1, "Width (in cubic units)")

            '   High
            pe3 = propGrid.AppendProperty(pe2, 4, "Range High", Me, "WidthRangeHigh", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the high end of the value range. Valid range: 1 to 12."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            '   Low
            pe3 = propGrid.AppendProperty(pe2, 4, "Range Low", Me, "WidthRangeLow", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the low end of the value range. Valid range: 1 to 12."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Depth
            pe2 = propGrid.AppendSubCategory(pe1, 1, "Depth (in cubic units)")

            '   High
            pe3 = propGrid.AppendProperty(pe2, 4, "Range High", Me, "DepthRangeHigh", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the high end of the value range. Valid range: 1 to 8."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            '   Low
            pe3 = propGrid.AppendProperty(pe2, 4, "Range Low", Me, "DepthRangeLow", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the low end of the value range. Valid range: 1 to 8."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Called last, so anything the base class appends comes after the cubes options in the
            ' grid.
            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ' WriteElement uses ElementName as the name of the element it opens, so changing this
            ' value changes the saved element name.
            ElementName = "Geometry.Cubes"
            Name = "Volume Cubes"
            Instructions.Text = "Determine the number of cubes."
            ' Turns on the answer bank, which EditItem updates after an exercise is edited.
            HasAnswerBank = True

        End Sub

        Public Overrides Sub ExerciseSetGenerate()
            ' Runs a full regeneration in this order: new random data, then solutions, then one
            ' exercise per value set, then their structures. Each step works on what the previous
            ' step produced, and the base call runs last, after Items is complete.
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' Runs after ReadElement has already filled ValueSets, so no new data is generated
            ' here. Solutions are recalculated and the exercises rebuilt from the stored sets,
            ' then formatted by RefreshStructure before the base class runs.
            SetSolutions()
            CreateExercises()
            CreateStructure()

            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            ' The base refresh runs first; then each exercise is reformatted and the answer lines
            ' are resized.
            MyBase.Refresh()

            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            ' Recomputes the answers of the existing value sets only; exercises and structures are
            ' not rebuilt here.
            SetSolutions()

            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Replaces all value sets with NumberOfExercises new random designs. Each exercise gets up
        ''' to 101 tries (trial 0 through 100) to find a design that IsDuplicate does not match
        ''' against the sets already added in this run.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim vs As CubesValueSet
            Dim cds As CubeStackDesign

            Dim r1 As Integer
            Dim low As Integer
            Dim high As Integer
            Dim trial As Integer

            'Height
            low = Me.HeightRangeLow
            high = Me.HeightRangeHigh
            ' The low bound is replaced by CheckMinValue's result before any draw, and width and
            ' depth are handled the same way below.
            low = CheckMinValue(low, high)

            'Width
            Dim wmin As Integer = Me.WidthRangeLow
            Dim wmax As Integer = Me.WidthRangeHigh
            wmin = CheckMinValue(wmin, wmax)

            'Depth
            Dim dmin As Integer = Me.DepthRangeLow
            Dim dmax As Integer = Me.DepthRangeHigh
            dmin = CheckMinValue(dmin, dmax)

            ' Clearing first means IsDuplicate compares only against sets produced in this run,
            ' and DuplicateCount counts only this run.
            Me.ValueSets.Clear()
            Me.DuplicateCount = 0

            For i As Integer = 0 To Me.NumberOfExercises - 1
                vs = New CubesValueSet
                cds = New CubeStackDesign

                For trial = 0 To 100

                    'Provide these numbers (so that the subsidiary functions have them available)
                    r1 = MyRandom.Next(low, high + 1)
                    ' Height, width and depth are all drawn again on every trial, so a retry after
                    ' a duplicate can change all three.
                    Dim width As Integer = MyRandom.Next(wmin, wmax + 1)
                    Dim depth As Integer = MyRandom.Next(dmin, dmax + 1)

                    'Get the cube design
                    Select Case Me.TaskDifficulty
                        Case CubesTaskDifficultyEnumeration.Level1
                            cds = StackDesign1(r1, width, depth)
                        Case CubesTaskDifficultyEnumeration.Level2
                            ' StackDesign2 and StackDesign3 draw further random values internally,
                            ' so a retry can give a different design even when the same height,
                            ' width and depth come up.
                            cds = StackDesign2(r1, width, depth)
                        Case CubesTaskDifficultyEnumeration.Level3
                            cds = StackDesign3(r1, width, depth)
                        Case Else
                            cds = StackDesign1(r1, width, depth)
                    End Select

                    ' If the design is still a duplicate on trial 100, the loop ends without Exit
                    ' For and that last duplicate design is kept. DuplicateCount records how many
                    ' exercises ended this way.
                    If Not Me.IsDuplicate(cds) Then
                        Exit For
                    Else
                        If trial = 100 Then
                            Me.DuplicateCount += 1
                        End If
                    End If
                Next

                ' The trial loop always runs at least once and always replaces cds, so the design
                ' created before the loop is never stored.
                vs.StackDesign = cds

                ' The set gets its answer before it joins ValueSets; SetSolutions later
                ' recalculates the answers of all sets.
                vs.CalculateSolution()

                Me.ValueSets.Add(vs)

            Next

            ' ShowDuplicates is only ever switched on here and is never reset to False.
            If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

        End Sub

        ''' <summary>
        ''' Two designs match when they have the same number of layers and every pair of layers at
        ''' the same index agrees on all nine compared fields. The top line collections are compared
        ''' only by their counts, not by the lengths or indents of their lines.
        ''' </summary>
        Private Function IsDuplicate(ByVal stackDesign As CubeStackDesign) As Boolean

            Dim duplicate As Boolean

            For i As Integer = 0 To Me.ValueSets.Count - 1

                ' Designs with different layer counts never match. In that case duplicate keeps
                ' its earlier value, which is False, because a True value returns at once.
                If stackDesign.Layers.Count = Me.ValueSets(i).StackDesign.Layers.Count Then

                    duplicate = True
                    ' For example, two Level1 stacks that are 3 high, 4 wide and 2 deep match; a
                    ' stack that is 3 by 4 by 3 differs from them at the first layer's
                    ' DepthInCubes.
                    For j As Integer = 0 To stackDesign.Layers.Count - 1
                        If Not stackDesign.Layers(j).CutOutWidthInCubes = Me.ValueSets(i).StackDesign.Layers(j).CutOutWidthInCubes _
                                OrElse Not stackDesign.Layers(j).CutOutDepthInCubes = Me.ValueSets(i).StackDesign.Layers(j).CutOutDepthInCubes _
                                OrElse Not stackDesign.Layers(j).DepthInCubes = Me.ValueSets(i).StackDesign.Layers(j).DepthInCubes _
                                OrElse Not stackDesign.Layers(j).WidthInCubes = Me.ValueSets(i).StackDesign.Layers(j).WidthInCubes _
                                OrElse Not stackDesign.Layers(j).TopDepthLines.Count = Me.ValueSets(i).StackDesign.Layers(j).TopDepthLines.Count _
                                OrElse Not stackDesign.Layers(j).TopWidthLines.Count = Me.ValueSets(i).StackDesign.Layers(j).TopWidthLines.Count _
                                OrElse Not stackDesign.Layers(j).LeftIndentInCubes = Me.ValueSets(i).StackDesign.Layers(j).LeftIndentInCubes _
                                OrElse Not stackDesign.Layers(j).IsTopLayer = Me.ValueSets(i).StackDesign.Layers(j).IsTopLayer _
                                OrElse Not stackDesign.Layers(j).HasCutOut = Me.ValueSets(i).StackDesign.Layers(j).HasCutOut Then
                            ' A single differing field clears the flag and stops the checks
                            ' against this candidate.
                            duplicate = False
                            Exit For
                        End If
                    Next
                End If

                If duplicate = True Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Builds a single block of height layers, each width by depth cubes, with no indent or
        ''' cutout. Only the first layer added carries the outline seen from above, and IsTopLayer
        ''' is left unset.
        ''' </summary>
        Private Function StackDesign1(ByVal heightInCubes As Integer, ByVal widthInCubes As Integer, ByVal depthInCubes As Integer) As CubeStackDesign

            Dim top As TopCubeLine
            Dim layer As CubeLayerDesign
            Dim topDepthLines As MyCollections.TCollection(Of TopCubeLine)
            Dim topWidthLines As MyCollections.TCollection(Of TopCubeLine)
            Dim cds As New CubeStackDesign

            'Provide these numbers (so that the subsidiary functions have them available)
            Dim height As Integer = heightInCubes
            Dim width As Integer = widthInCubes
            Dim depth As Integer = depthInCubes

            cds.HeightInCubes = heightInCubes
            cds.DepthInCubes = depthInCubes
            cds.WidthInCubes = widthInCubes

            'The top line set (ie, outline of the cubes as seen from above) 
            topDepthLines = New MyCollections.TCollection(Of TopCubeLine)
            topWidthLines = New MyCollections.TCollection(Of TopCubeLine)

            ' A grid of width by depth cells needs width + 1 lines running in the depth direction
            ' and depth + 1 lines running in the width direction. For width 3 and depth 2, that
            ' gives four lines of length 2 and three lines of length 3.
            For j As Integer = 0 To width
                top = New TopCubeLine
                top.LengthInCubes = depth
                topDepthLines.Add(top)
            Next j

            For j As Integer = 0 To depth
                top = New TopCubeLine
                top.LengthInCubes = width
                topWidthLines.Add(top)
            Next j

            'Add the layers
            For j As Integer = 0 To height - 1

                layer = New CubeLayerDesign

                ' The first layer receives these two collections themselves, not copies; the later
                ' layers receive none.
                If j = 0 Then
                    layer.TopDepthLines = topDepthLines
                    layer.TopWidthLines = topWidthLines
                End If

                layer.WidthInCubes = width
                layer.DepthInCubes = depth

                cds.Layers.Add(layer)
            Next j

            Return cds

        End Function

        ''' <summary>
        ''' Builds up to two blocks: height0 full-size base layers and, when height is positive, an
        ''' upper block of height layers with a w by d footprint. The upper block's layers are added
        ''' to Layers first, followed by the base's layers.
        ''' </summary>
        Private Function StackDesign2(ByVal heightInCubes As Integer, ByVal widthInCubes As Integer, ByVal depthInCubes As Integer) As CubeStackDesign

            Dim top As TopCubeLine
            Dim layer As CubeLayerDesign
            Dim cds As New CubeStackDesign

            'Provide these numbers (so that the subsidiary functions have them available)
            Dim height0 As Integer = MyRandom.Next(1, heightInCubes)
            ' height0 takes part of the total height and the upper block gets the rest. For
            ' heightInCubes 6 and a draw of 2, the base gets 2 layers and the upper block 4. When
            ' the draw equals heightInCubes, height is 0 and no upper block is built.
            Dim height As Integer = heightInCubes - height0

            'New overhang
            Dim cur1 As Integer
            Dim cur2 As Integer
            Dim w As Integer
            Dim d As Integer
            Dim topDepthLines0 As New MyCollections.TCollection(Of TopCubeLine)
            Dim topWidthLines0 As New MyCollections.TCollection(Of TopCubeLine)

            cds.HeightInCubes = heightInCubes
            cds.DepthInCubes = depthInCubes
            cds.WidthInCubes = widthInCubes

            If height > 0 Then

                ' A coin flip picks which footprint side gets one extra on its upper draw limit,
                ' so in each design only one of w and d has the raised limit.
                If (MyRandom.Next(2) = 0) Then
                    cur1 = widthInCubes + 1
                    cur2 = depthInCubes
                Else
                    cur1 = widthInCubes
                    cur2 = depthInCubes + 1
                End If
                ' Each side's lower draw limit is half of its upper limit, rounded down by integer
                ' division. That limit can be 0, and the next two lines raise a result of 0 to 1.
                ' For width 4 and depth 3 in the first branch, w comes from Next(2, 5) and d from
                ' Next(1, 3).
                w = MyRandom.Next(cur1 \ 2, cur1)
                d = MyRandom.Next(cur2 \ 2, cur2)
                If w = 0 Then w = 1
                If d = 0 Then d = 1

                For j As Integer = 0 To w
                    top = New TopCubeLine
                    top.LengthInCubes = d
                    topDepthLines0.Add(top)
                Next j

                For j As Integer = 0 To d
                    top = New TopCubeLine
                    top.LengthInCubes = w
                    topWidthLines0.Add(top)
                Next j

                'Add the layers
                For j As Integer = 0 To height - 1
                    layer = New CubeLayerDesign
                    If j = 0 Then
                        layer.TopDepthLines = topDepthLines0
                        layer.TopWidthLines = topWidthLines0
                    End If
                    layer.WidthInCubes = w
                    layer.DepthInCubes = d
                    ' The indent is the part of the depth that the upper block leaves uncovered;
                    ' for depth 3 and d 2 it is 1.
                    layer.LeftIndentInCubes = depthInCubes - d
                    cds.Layers.Add(layer)
                Next j

            End If

            Dim width As Integer = widthInCubes
            Dim depth As Integer = depthInCubes

            'The top line set (ie, outline of the cubes as seen from above) 
            Dim topDepthLines As New MyCollections.TCollection(Of TopCubeLine)
            Dim topWidthLines As New MyCollections.TCollection(Of TopCubeLine)

            For j As Integer = 0 To width
                top = New TopCubeLine

                If j < w + 1 Then
                    top.LengthInCubes = depth - d
                Else
                    top.LengthInCubes = depth
                End If
                topDepthLines.Add(top)
            Next j

            For j As Integer = 0 To depth
                top = New TopCubeLine
                If j < (depth - d) Then
                    top.LengthInCubes = width
                Else
                    top.LengthInCubes = width - w
                    top.LeftIndentInCubes = w
                End If
                topWidthLines.Add(top)
            Next j

            'Add the layers
            For j As Integer = 0 To height0 - 1
                layer = New CubeLayerDesign
                If j = 0 Then
                    ' Only the first base layer is flagged IsTopLayer and receives the outline;
                    ' IsTopLayer is one of the fields that IsDuplicate compares.
                    layer.IsTopLayer = True
                    layer.TopDepthLines = topDepthLines
                    layer.TopWidthLines = topWidthLines
                End If
                layer.WidthInCubes = width
                layer.DepthInCubes = depth
                cds.Layers.Add(layer)
            Next j

            Return cds

        End Function

        ''' <summary>
        ''' Works like StackDesign2, but the upper block has a fixed size, one cube less than the
        ''' base in width and depth (never below 1), and cutouts are added. One cutout is shared by
        ''' every base layer and, when both upper sides exceed 1, another is shared by every upper
        ''' layer.
        ''' </summary>
        Private Function StackDesign3(ByVal heightInCubes As Integer, ByVal widthInCubes As Integer, ByVal depthInCubes As Integer) As CubeStackDesign

            Dim top As TopCubeLine
            Dim layer As CubeLayerDesign
            Dim cds As New CubeStackDesign

            'Provide these numbers (so that the subsidiary functions have them available)
            Dim height0 As Integer = MyRandom.Next(1, heightInCubes)
            Dim height As Integer = heightInCubes - height0

            'New overhang
            Dim width0 As Integer
            Dim depth0 As Integer
            Dim topDepthLines0 As New MyCollections.TCollection(Of TopCubeLine)
            Dim topWidthLines0 As New MyCollections.TCollection(Of TopCubeLine)

            'Cutout
            Dim cutOutOn As Boolean
            Dim cutOutWidth As Integer
            Dim cutOutDepth As Integer
            Dim cutOutOn0 As Boolean
            Dim cutOutWidth0 As Integer
            Dim cutOutDepth0 As Integer
            ' Each side of the base cutout is drawn between about 40% and about 60% of the block's
            ' side, and CInt rounds halves to even. For width 5, minWidth is 2 and maxWidth is
            ' CInt(3.0) + 1 = 4. A block side of 1 leaves that cutout side at 0.
            Dim minWidth As Integer = CInt(widthInCubes * 0.4)
            Dim minDepth As Integer = CInt(depthInCubes * 0.4)
            Dim maxWidth As Integer = CInt(widthInCubes * 0.6) + 1
            Dim maxDepth As Integer = CInt(depthInCubes * 0.6) + 1
            If widthInCubes > 1 Then cutOutWidth = MyRandom.Next(minWidth, maxWidth)
            If depthInCubes > 1 Then cutOutDepth = MyRandom.Next(minDepth, maxDepth)
            ' The cutout is switched on only when both of its sides are smaller than the block's;
            ' a cutout side left at 0 still passes this test.
            If cutOutWidth < widthInCubes AndAlso cutOutDepth < depthInCubes Then
                cutOutOn = True
            End If

            cds.HeightInCubes = heightInCubes
            cds.DepthInCubes = depthInCubes
            cds.WidthInCubes = widthInCubes

            If height > 0 Then

                ' For width 5 and depth 4, the upper block is 4 by 3.
                width0 = widthInCubes - 1
                depth0 = depthInCubes - 1
                If width0 = 0 Then width0 = 1
                If depth0 = 0 Then depth0 = 1

                ' The upper cutout is drawn only when both upper sides exceed 1. Its width is
                ' drawn with bounds cutOutWidth - 1 and width0 - 1, and its depth likewise.
                ' Otherwise cutOutOn0 stays False and both upper cutout sides stay 0.
                If width0 > 1 AndAlso depth0 > 1 Then
                    minWidth = cutOutWidth - 1
                    minDepth = cutOutDepth - 1
                    maxWidth = width0 - 1
                    maxDepth = depth0 - 1
                    If width0 > 1 Then cutOutWidth0 = MyRandom.Next(minWidth, maxWidth)
                    If depth0 > 1 Then cutOutDepth0 = MyRandom.Next(minDepth, maxDepth)
                    ' Both upper cutout sides must be positive for the upper cutout to be used.
                    If cutOutWidth0 > 0 AndAlso cutOutDepth0 > 0 Then
                        cutOutOn0 = True
                    Else
                        cutOutOn0 = False
                    End If
                End If

                For j As Integer = 0 To width0
                    top = New TopCubeLine
                    top.LengthInCubes = depth0
                    topDepthLines0.Add(top)
                Next j

                For j As Integer = 0 To depth0
                    top = New TopCubeLine
                    top.LengthInCubes = width0
                    topWidthLines0.Add(top)
                Next j

                'Add the layers
                For j As Integer = 0 To height - 1
                    layer = New CubeLayerDesign
                    If j = 0 Then
                        layer.TopDepthLines = topDepthLines0
                        layer.TopWidthLines = topWidthLines0
                    End If
                    layer.WidthInCubes = width0
                    layer.DepthInCubes = depth0
                    ' The indent is depth minus depth0, which is 1 unless depth is 1, in which
                    ' case it is 0.
                    layer.LeftIndentInCubes = depthInCubes - depth0
                    layer.HasCutOut = cutOutOn0
                    layer.CutOutWidthInCubes = cutOutWidth0
                    layer.CutOutDepthInCubes = cutOutDepth0
                    cds.Layers.Add(layer)
                Next j

            End If

            Dim width As Integer = widthInCubes
            Dim depth As Integer = depthInCubes

            'The top line set (ie, outline of the cubes as seen from above) 
            Dim topDepthLines As New MyCollections.TCollection(Of TopCubeLine)
            Dim topWidthLines As New MyCollections.TCollection(Of TopCubeLine)

            For j As Integer = 0 To width
                top = New TopCubeLine
                ' When no upper block was built, width0 and depth0 stay 0 and cutOutOn0 stays
                ' False, so every line gets its full length and the outline is the plain
                ' rectangle.
                If j < width0 + 1 Then
                    If j < width0 - cutOutWidth0 + 1 OrElse Not cutOutOn0 Then
                        top.LengthInCubes = depth - depth0
                    Else
                        top.LengthInCubes = depth - depth0 + cutOutDepth0
                    End If
                Else
                    top.LengthInCubes = depth
                End If
                topDepthLines.Add(top)
            Next j

            For j As Integer = 0 To depth
                top = New TopCubeLine
                If j < (depth - depth0) Then
                    top.LengthInCubes = width
                Else
                    If j < (depth - depth0 + cutOutDepth0) AndAlso cutOutOn0 Then
                        top.LengthInCubes = width - width0 + cutOutWidth0
                        top.LeftIndentInCubes = width0 - cutOutWidth0
                    Else
                        top.LengthInCubes = width - width0
                        top.LeftIndentInCubes = width0
                    End If
                End If
                topWidthLines.Add(top)
            Next j

            'Add the layers
            For j As Integer = 0 To height0 - 1
                layer = New CubeLayerDesign
                If j = 0 Then
                    layer.IsTopLayer = True
                    layer.TopDepthLines = topDepthLines
                    layer.TopWidthLines = topWidthLines
                End If
                layer.WidthInCubes = width
                layer.DepthInCubes = depth
                ' Every base layer carries the base cutout settings, not only the first one.
                layer.HasCutOut = cutOutOn
                layer.CutOutWidthInCubes = cutOutWidth
                layer.CutOutDepthInCubes = cutOutDepth
                cds.Layers.Add(layer)
            Next j

            Return cds
        End Function

        ''' <summary>
        ''' Recalculates the stored answer of every value set in place. Generation, SetupAfterOpen
        ''' and ExerciseSetUpdate all call it.
        ''' </summary>
        Private Sub SetSolutions()
            Dim vs As CubesValueSet

            For Each vs In Me.ValueSets
                vs.CalculateSolution()
            Next

        End Sub

        ''' <summary>
        ''' Items is cleared and refilled with one CubesExercise per value set, in ValueSets order.
        ''' ExerciseIndex records each position, and EditItem uses it to address the answer bank.
        ''' </summary>
        Public Sub CreateExercises()

            Dim i As Integer
            Dim e As CubesExercise

            'Add exercises
            Me.Items.Clear()

            For i = 0 To Me.ValueSets.Count - 1
                e = New CubesExercise(Me.ValueSets(i))
                e.ExerciseIndex = i
                Me.Items.Add(e)
            Next

        End Sub

        ''' <summary>
        ''' Builds each exercise's structure, so Items must already hold the exercises made by
        ''' CreateExercises.
        ''' </summary>
        Public Sub CreateStructure()

            Dim e As Exercise

            For Each e In Me.Items
                e.CreateStructure()
            Next

        End Sub

        Public Sub RefreshStructure()

            ' The loop variable is typed CubesExercise, so any other kind of item in Items raises
            ' an InvalidCastException.
            For Each e As CubesExercise In Me.Items
                e.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, _
                    Me.Cubesize, Me.UnitLabel)
                e.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
                ' Dimensions are calculated only after the font, colors, Cubesize and UnitLabel
                ' have been applied to the exercise.
                e.CalculateDimensions()
            Next

            'Set the answerline width
            Me.SetAnswerLines()

        End Sub

        ''' <summary>
        ''' Works in two passes. The first pass finds the widest answer label among all exercises;
        ''' the second gives every exercise that width along with the answer line options. With no
        ''' items, nothing is set.
        ''' </summary>
        Public Sub SetAnswerLines()
            'Find the maximum width
            Dim w As Integer
            Dim maxWidth As Integer
            Dim e As Exercise

            For Each e In Me.Items
                w = e.AcquireAnswerLabelWidth()
                ' maxWidth starts at 0, so if every label width is 0 or less, every exercise gets
                ' a width of 0.
                If w > maxWidth Then maxWidth = w
            Next

            'Set the width & answerline options
            For Each e In Me.Items
                e.AnswerLineWidth = maxWidth
                e.SetAnswerLineOptions(Me.Appearance.AnswerLines)
            Next

        End Sub

        ''' <summary>
        ''' Reorders the exercises by rebuilding ValueSets from clones taken in the order given by
        ''' GetScrambledIntegers, then recreating Items and their structures from the reordered
        ''' sets.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim vs As MyCollections.TCollection(Of CubesValueSet)
            Dim itemsCopy As ItemCollection
            Dim indices As MyCollections.TCollection(Of Integer)
            Dim v As Integer

            'Store a scrambled copy
            vs = New MyCollections.TCollection(Of CubesValueSet)
            itemsCopy = New ItemCollection
            ' indices needs an entry for each value set. The loop also reads Items at the same
            ' positions, so Items must have at least as many entries as ValueSets.
            indices = GetScrambledIntegers(Me.ValueSets.Count)

            For v = 0 To Me.ValueSets.Count - 1
                vs.Add(CType(Me.ValueSets.Item(indices(v)).Clone, CubesValueSet))
                itemsCopy.Add(CType(Me.Items.Item(indices(v)).Clone, Exercise))
            Next

            'Store back to data
            Me.ValueSets.Clear()
            Me.Items.Clear()

            ' Each value set is cloned again as it is put back, so ValueSets does not hold the
            ' same objects as the temporary vs collection.
            For Each tempVS As CubesValueSet In vs
                Me.ValueSets.Add(CType(tempVS.Clone, CubesValueSet))
            Next

            'Refresh structure
            Me.CreateExercises()
            ' Solutions are not recalculated and RefreshStructure is not called here. The
            ' exercises are rebuilt from the reordered sets, with fresh ExerciseIndex values
            ' starting at 0.
            Me.CreateStructure()

        End Sub

        ''' <summary>
        ''' Writes this set as one element named by ElementName, holding the General properties,
        ''' then the base class's content, then a ValueSets element with each value set's XML in
        ''' order. ReadElement reads these parts back in the same order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            Dim vs As CubesValueSet

            'begin element child
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            'write property elements (not able to do with inheritance)
            writer = WriteProperties(writer, Me, "General")

            'Write MyBase
            writer = MyBase.WriteElement(writer)

            'Write value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each vs In Me.ValueSets
                ' Each value set writes itself and returns the writer, which is then passed on to
                ' the next value set.
                writer = vs.WriteXml(writer)
            Next

            writer.WriteEndElement()

            'end element child
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Saves only the General properties and the base options, without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            'write property elements
            writer = WriteProperties(writer, Me, "General")

            Return MyBase.WriteOptions(writer)
        End Function

        ''' <summary>
        ''' Restores the properties, base content and value sets written by WriteElement; nothing is
        ''' read when iterator is Nothing.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                Dim child As XPathNodeIterator
                Dim value As CubesValueSet

                'read property elements
                ReadProperties(iterator, Me, "General")

                'read MyBase
                MyBase.ReadElement(iterator)

                'read value sets
                child = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                ' SelectDescendants with matchSelf True finds ValueSets elements at or below the
                ' current node. MoveNext positions on the first one before its element children
                ' are selected.
                child.MoveNext()

                child = child.Current.SelectChildren(XPathNodeType.Element)

                'read values
                If child.Count > 0 Then
                    ' Each child element becomes a new CubesValueSet appended to ValueSets.
                    ' ValueSets is not cleared first, so loading into a set that already holds
                    ' value sets adds to them.
                    While child.MoveNext

                        value = New CubesValueSet()
                        value.ReadXml(child.Current.SelectChildren(XPathNodeType.Element))
                        Me.ValueSets.Add(value)
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' Mirrors WriteOptions: the General properties are read first, then the base options.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                'read property elements
                ReadProperties(iterator, Me, "General")

                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Edits only items that are exercises and are CubesExercise instances. After a successful
        ''' edit, the answer bank entry at the exercise's index is replaced with its formatted
        ''' solution. Every other case returns False.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean
            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim cubesItem As CubesExercise = TryCast(item, CubesExercise)

                If cubesItem IsNot Nothing Then

                    If cubesItem.Edit Then
                        Me.AnswerBank.ChangeAnswerBank(cubesItem.ExerciseIndex, cubesItem.AcquireFormattedSolution)

                        Return True
                    Else
                        Return False
                    End If

                End If

            End If

            Return False
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' Always returns False; this set does no element-level editing.
            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone copies every field, including the reference held in _valueSets. That
        ''' field is therefore replaced with a clone of the collection, so the copy does not share
        ''' this set's collection object. The result then goes through MyBase.Clone, and its return
        ''' value is cast back to Cubes.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedSet As Cubes

            clonedSet = CType(Me.MemberwiseClone, Cubes)

            clonedSet._valueSets = DirectCast(Me.ValueSets.Clone, MyCollections.TCollection(Of CubesValueSet))

            clonedSet = CType(MyBase.Clone(clonedSet), Cubes)

            Return clonedSet
        End Function

    End Class

End Namespace
