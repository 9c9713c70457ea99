Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.SudokuGenerator
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Drawing

Namespace Puzzles
''' <summary>
''' One exercise set of Sudoku puzzles. ValueSets holds the generated grids, one per exercise, and
''' Items is rebuilt from them, so both stay in the same order.
''' </summary>
Public Class Sudoku
    Inherits ExerciseSet

    ''' <summary>
    ''' Saved to and read from the document, so a reopened worksheet shows the same puzzles without
    ''' generating new ones.
    ''' </summary>
    Friend ReadOnly Property ValueSets As New TCollection(Of SudokuValueSet)

    'Difficulty Level
    Private _difficultyLevel As GameLevelEnum = GameLevelEnum.VeryEasy
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Easy", "Medium", "Hard", "Expert")>
    Public Property DifficultyLevel As GameLevelEnum
        Get
            Return _difficultyLevel
        End Get
        Set(ByVal value As GameLevelEnum)
            _difficultyLevel = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh As Integer = 10

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow As Integer = 1

    'Appearance options
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
    Public Property CellSize As Integer = 40

    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If

        Dim initProps As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing

        initProps = GetInitialProperties(propGrid)

        'Difficulty Level
        pe = propGrid.AppendProperty(initProps,
            3,
            "Level of Difficulty",
            Me,
            NameOf(DifficultyLevel),
            "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New PropertyRadioButtonLook()
        ' One row per displayed value, so each radio button gets its own line in the grid.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues().Length
        pe.Property.Comment = "Sets the level of difficulty for solving the puzzle."
        ' The masking depends on the level, so changing it generates new puzzles.
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


        pe = propGrid.AppendProperty(initProps,
            5,
            "Cell Size",
            Me,
            NameOf(CellSize),
            "")

        pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
        ' Cell size only changes layout, so a Refresh keeps the current puzzles.
        pe.Property.Tag = PropertyTagEnumeration.Refresh


        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' The grid itself is the answer, so the answer bank, duplicate warning and answer lines are
    ''' turned off.
    ''' </summary>
    Sub New()
        ElementName = "Puzzles.Sudoku"

        'set defaults for excercise set header
        Name = "Sudoku"
        NumberOfExercises = 1
        Instructions.Text = "Fill the grid so that every row, every column and every 3x3 box contains the numbers 1 to 9."

        HasAnswerBank = False
        HasDuplicateWarning = False
        Appearance.HasAnswerLines = False

    End Sub

    ''' <summary>
    ''' Order matters: new value sets first, then exercises built from them, then each table filled
    ''' from its value set.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Uses the ValueSets read by ReadElement and never calls GenerateNewData, so loaded puzzles
    ''' are kept. RefreshStructure sets formatting and dimensions before the base lays them out.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        'in this case just do same as exercisesetgenerate
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        'recalc data - so don't call generate new data
        MyBase.Refresh()
        RefreshStructure()

    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        'this just reformats whatever is there - don't cause regeneration of a new exercise set

        RefreshStructure()

        MyBase.ExerciseSetUpdate()
    End Sub


    Public Overrides Sub GenerateNewData()
        'make this create number collections and a valueset

        'check for valid numbers, etc.
        Dim intLow As Integer = RangeLow
        Dim intHigh As Integer = RangeHigh
        intLow = MyMath.Utilities.CheckMinValue(intLow, intHigh)

        ' Old puzzles are dropped so that each exercise gets exactly one new value set.
        ValueSets.Clear()

        'setup variables
        Dim cells(,) As CellStateClass
        Dim cellFiller As PopulateCells
        Dim groupRemover As MaskPuzzle

        Dim dataItems As TCollection(Of SudokuDataItem) = Nothing
        Dim dataItem As SudokuDataItem = Nothing

        For exIndex As Integer = 0 To NumberOfExercises - 1
            'Execute for every exercise instance
            'Call New PopulateCells and call GeneratePuzzle()
            cellFiller = New PopulateCells()
            groupRemover = New MaskPuzzle(DifficultyLevel)

            ' Fills a whole new grid and masks it on each attempt, until the masker stops
            ' reporting NotGood. If LevelChanged is set, the next attempt uses a fresh masker at
            ' DifficultyLevel.
            Do
                cells = cellFiller.GeneratePuzzle()

                'Call New MaskPuzzle() and pass cells to their new instance
                groupRemover.Mask(cells)
                If groupRemover.LevelChanged Then
                    groupRemover = New MaskPuzzle(DifficultyLevel)
                End If

            Loop While groupRemover.NotGood

            'Retrieve the result of the new instance of MaskPuzzle and copy it to the matching elements
            'of the new TCollection(Of SudokuDataItem) and assign the TCollection to the GameData

            'Create new item collection
            dataItems = New TCollection(Of SudokuDataItem)

            'Index in For loops is for table row and column position (row, column)
            For tableRow As Integer = 1 To cells.GetUpperBound(0)
                ' Both loops start at 1, so index 0 of each dimension is never copied. With upper
                ' bounds of 9, this gives 81 items in row order, with cell (r, c) at position
                ' (r-1)*9 + (c-1).
                For tableColumn As Integer = 1 To cells.GetUpperBound(1)
                    'Create instance of SudokuDataItem
                    dataItem = New SudokuDataItem()

                    ' IsAnswer is set for every cell whose state is anything other than
                    ' CellStateEnum.Answer; the rest keep the default.
                    If cells(tableRow, tableColumn).CellState <> SudokuGenerator.CellStateEnum.Answer Then
                        dataItem.IsAnswer = True
                    End If
                    ' Every cell stores its solution digit, whether it is shown or hidden.
                    dataItem.Value = cells(tableRow, tableColumn).Answer.ToString()
                    dataItems.Add(dataItem)
                Next
            Next

            'Copy TCollection into GameData property of the SudokuValueSet
            Dim valueSet As SudokuValueSet = New SudokuValueSet()
            valueSet.GameData = dataItems
            'Copy the SudokuValueSet instance to the TCollection(Of Sudoku Value Set)
            ValueSets.Add(valueSet)
        Next

    End Sub

    ''' <summary>
    ''' Items are rebuilt from ValueSets, so ExerciseIndex equals the position in both collections.
    ''' Each exercise gets the ValueSets entry itself, not a copy.
    ''' </summary>
    Public Sub CreateExercises()
        'Clear any old exercise information
        Items.Clear()

        For exIndex As Integer = 0 To ValueSets.Count - 1
            'Execute for every exercise instance
            'Create new SudokuExercise instance and copy value set
            'Set the ExerciseIndex and add to the Collection
            Dim ex As SudokuExercise
            ex = New SudokuExercise(ValueSets.Item(exIndex))
            ex.ExerciseIndex = exIndex
            Items.Add(ex)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each ex As Exercise In Items
            ex.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' This procedure refreshes the structure font, color, and key color, if any
    ''' formatting has changed, as well as its dimensions.
    ''' </summary>
    Public Sub RefreshStructure()
        ' Formatting runs as a separate first pass, so every table has its new font and cell size
        ' before its height and width are read.
        For Each ex As SudokuExercise In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        'calculate dimensions
        For Each ex As SudokuExercise In Items
            ex.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub Shuffle()

        Dim newValueSets As TCollection(Of SudokuValueSet) = New TCollection(Of SudokuValueSet)()
        Dim newItems As ItemCollection = New ItemCollection()

        ' Each entry is used as an index into both ValueSets and Items, so puzzle data and
        ' exercise move together.
        Dim newIndexes As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(DirectCast(ValueSets.Item(newIndexes.Item(i)).Clone(), SudokuValueSet))
            newItems.Add(CType(Items(newIndexes.Item(i)).Clone(), Exercise))
        Next

        ' The old collections are cleared only after the new ones are built, because the new ones
        ' are copied from them.
        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As SudokuValueSet In newValueSets
            ValueSets.Add(DirectCast(valueSet.Clone(), SudokuValueSet))
        Next

        For Each it As Item In newItems
            Items.Add(DirectCast(it.Clone(), Exercise))
        Next
    End Sub

    ''' <summary>
    ''' The ValueSets element is written inside the set element, after the properties and base data;
    ''' ReadElement looks for it by name.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If

        'Write header for exercise set
        'Write new element for document type
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write remaining elements
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        'Write data for puzzle
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each sd As SudokuValueSet In ValueSets
            writer = sd.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets

        'Close header for exercise set
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If

        'Write remaining elements
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        'read remaining elements
        If Not (iterator Is Nothing) Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Each child of the first ValueSets element is one value set, and its own child
            ' elements are passed to ReadXml.
            Dim iteratorDataSets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iteratorDataSets.MoveNext()
            iteratorDataSets = iteratorDataSets.Current.SelectChildren(XPathNodeType.Element)
            ' An empty ValueSets element adds no value sets.
            If iteratorDataSets.Count > 0 Then
                While iteratorDataSets.MoveNext
                    Dim valueSet As SudokuValueSet = New SudokuValueSet()
                    Dim iteratorValueSet As XPathNodeIterator
                    iteratorValueSet = iteratorDataSets.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(iteratorValueSet)
                    ValueSets.Add(valueSet)
                End While
            End If
        End If

    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        'read remaining elements
        If Not (iterator Is Nothing) Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If

    End Sub

    ''' <summary>
    ''' Returns False for null, non-exercise or non-Sudoku items. SudokuExercise.Edit always returns
    ''' False, so the answer bank is never changed here.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item Is Nothing Then
            Return False
        End If

        If item.ItemType <> ItemTypeEnumeration.Exercise Then
            Return False
        End If

        Dim ex As SudokuExercise = TryCast(item, SudokuExercise)
        If ex Is Nothing Then
            Return False
        End If

        If Not ex.Edit() Then
            'no change to exercise
            Return False
        End If

        'update answer bank if necessary
        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution())
        Return True
    End Function

    Public Overrides Function Clone() As Object
        Dim es As Sudoku = DirectCast(MemberwiseClone(), Sudoku)

        ' Gives the copy its own ValueSets, so shuffling or regenerating one set does not change
        ' the other.
        es._valueSets = CType(ValueSets.Clone(), TCollection(Of SudokuValueSet))

        es = DirectCast(Clone(es), Sudoku)
        Return es
    End Function

End Class
End Namespace
