' Builds a worksheet of magic-square exercises. Each exercise is a 3 x 3 or 4 x 4 grid of integers
' whose rows, columns and diagonals all share one sum, built from a randomly drawn base and
' increment. GenerateNewData fills ValueSets with one value set per exercise. SetSolutions then
' works out each set's solution and clue cells, CreateExercises wraps each set in an exercise
' item, and CreateStructure and RefreshStructure lay the items out. ValueSets is the state every
' path starts from: generating, loading from XML and shuffling all rebuild Items from it. The
' settings are shown in a property grid and saved to XML along with the value sets.
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

''' <summary>
''' Exercise set whose Items are always derived from ValueSets, one MagicSquaresExercise per value
''' set, in the same order.
''' </summary>
Public Class MagicSquares : Inherits DocData.ExerciseSet

#Region " Members "

    ''' <summary>
    ''' One value set per exercise, filled by GenerateNewData or ReadElement. It is the source that
    ''' CreateExercises turns into Items, so its order is the exercise order.
    ''' </summary>
    Dim _valueSets As New TCollection(Of MagicSquaresValueSet)
    ''' <summary>
    ''' Picks which generator GenerateNewData calls. Any value other than ThreeXThree takes the 4 x
    ''' 4 path.
    ''' </summary>
    Dim _squareSize As MagicSquaresSizeEnumeration = MagicSquaresSizeEnumeration.ThreeXThree
    ''' <summary>
    ''' Inclusive upper bound for the random base. With the default low of 4, bases 4 to 8 can be
    ''' drawn.
    ''' </summary>
    Dim _baseRangeHigh As Integer = 8
    Dim _baseRangeLow As Integer = 4
    ''' <summary>
    ''' Inclusive bounds for the random increment, 1 to 2 by default. The increment scales the 3 x 3
    ''' values and shifts the 4 x 4 values.
    ''' </summary>
    Dim _incrementRangeHigh As Integer = 2
    Dim _incrementRangeLow As Integer = 1
    ''' <summary>
    ''' Number of clue cells passed to each value set's SetHints during SetSolutions.
    ''' </summary>
    Dim _hints As Integer = 3
    ''' <summary>
    ''' Cell size in hundredths of an inch, passed to each exercise in RefreshStructure.
    ''' </summary>
    Dim _cellSize As Integer = 55
    Dim _magicNumberLabelText As String = "Magic Number:"

#End Region

#Region " Properties "

    ''' <summary>
    ''' Read-only reference to the live collection. Callers that add or clear entries change what
    ''' CreateExercises builds next.
    ''' </summary>
    Public ReadOnly Property ValueSets As TCollection(Of MagicSquaresValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The display attribute lists two labels in enumeration order, so the first label maps to
    ''' ThreeXThree.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"3 x 3", "4 x 4"})>
    Public Property SquareSize As MagicSquaresSizeEnumeration
        Get
            Return _squareSize
        End Get
        Set(value As MagicSquaresSizeEnumeration)
            _squareSize = value
        End Set
    End Property

    ''' <summary>
    ''' The -99 to 99 limit is declared only through the grid's validator attribute; the setter
    ''' stores whatever it receives, including values read from XML.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})>
    Public Property BaseRangeHigh As Integer
        Get
            Return _baseRangeHigh
        End Get
        Set(value As Integer)
            _baseRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})>
    Public Property BaseRangeLow As Integer
        Get
            Return _baseRangeLow
        End Get
        Set(value As Integer)
            _baseRangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})>
    Public Property IncrementRangeHigh As Integer
        Get
            Return _incrementRangeHigh
        End Get
        Set(value As Integer)
            _incrementRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})>
    Public Property IncrementRangeLow As Integer
        Get
            Return _incrementRangeLow
        End Get
        Set(value As Integer)
            _incrementRangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The grid limits clues to 1 to 8. The value takes effect the next time SetSolutions runs.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 8})>
    Public Property Hints As Integer
        Get
            Return _hints
        End Get
        Set(value As Integer)
            _hints = value
        End Set
    End Property

    ''' <summary>
    ''' The grid limits this to 25 to 100; like the other setters, this one does no checking of its
    ''' own.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {25, 100})>
    Public Property CellSize As Integer
        Get
            Return _cellSize
        End Get
        Set(value As Integer)
            _cellSize = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    Public Property MagicNumberLabelText As String
        Get
            Return _magicNumberLabelText
        End Get
        Set(value As String)
            _magicNumberLabelText = value
        End Set
    End Property

#End Region

#Region " Option Specific Methods "

    ''' <summary>
    ''' Fills the property grid with the shared settings, then this set's own settings, then the
    ''' shared closing settings, and binds each row to a property of this object by name. The names
    ''' must match the public property names exactly, or the binding will not find them.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        ' Fails early so a null grid doesn't surface later as a null reference inside the appends.
        If IsNothing(propGrid) Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim initials As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        initials = GetInitialProperties(propGrid)

        enumerator = propGrid.AppendProperty(initials, 1, "Square Size", Me, "SquareSize", "")
        ' The tag states how much must be rebuilt after an edit. Size and range settings change
        ' the numbers themselves, so they carry ExerciseSetGenerate.
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        enumerator.Property.Comment = "Sets the activity task."

        enumerator = propGrid.AppendProperty(initials, 1, "Base Range High", Me, "BaseRangeHigh", "")
        enumerator.Property.Comment = "Sets the high end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(initials, 1, "Base Range Low", Me, "BaseRangeLow", "")
        enumerator.Property.Comment = "Sets the low end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(initials, 1, "Increment Range High", Me, "IncrementRangeHigh", "")
        enumerator.Property.Comment = "Sets the high end of the increment range which controls the size and spread of the magic square numbers. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(initials, 1, "Increment Range Low", Me, "IncrementRangeLow", "")
        enumerator.Property.Comment = "Sets the low end of the increment range which controls the size and spread of the magic square numbers. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' The grid shows Hints with the label "Clues". It is tagged ExerciseSetUpdate because
        ' changing it only needs the override of that name, which reruns SetSolutions and so
        ' SetHints, while keeping the existing numbers.
        enumerator = propGrid.AppendProperty(initials, 4, "Clues", Me, "Hints", "")
        enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        enumerator.Property.Comment = "Sets the number of clues. Valid values: 1 to 8"

        ' Cell size and the label text only change the layout, so they carry the Refresh tag; the
        ' Refresh override passes both values into RefreshStructure.
        enumerator = propGrid.AppendProperty(initials, 5, "Cell Size", Me, "CellSize", "")
        enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        enumerator.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 100."
        enumerator.Property.Tag = PropertyTagEnumeration.Refresh

        enumerator = propGrid.AppendProperty(initials, 1, "Magic Number Label Text", Me, "MagicNumberLabelText", "")
        enumerator.Property.Tag = PropertyTagEnumeration.Refresh
        enumerator.Property.Comment = "Sets the text for the magic number label."

        ' Must come after this class's rows so the shared closing settings appear below them.
        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Sets the defaults a new set starts with. ElementName is also the name of the XML element
    ''' that WriteElement opens.
    ''' </summary>
    Sub New()
        ' Load default values
        ElementName = "MagicSquares"
        Name = "Magic Squares"
        NumberOfExercises = 3
        Instructions.Text = "Find the magic number."
        HasAnswerBank = False
    End Sub

    ''' <summary>
    ''' Full rebuild path: draw new numbers, compute solutions and clues, wrap them as exercises,
    ''' lay out the exercises, then let the base class finish. Each step reads what the step before
    ''' it produced, so the order must stay.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already holds the saved numbers, so generation is skipped.
    ''' Solutions, exercises and structure are rebuilt from the loaded sets, and the format is
    ''' applied before the base class receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Layout-only path: the base refresh runs first, then every exercise gets the current fonts,
    ''' colors, cell size and label text.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Clue-only path: recomputes solutions and clue cells on the existing value sets without
    ''' drawing new numbers or rebuilding Items.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Replaces ValueSets with NumberOfExercises new sets. For each exercise it draws a base and an
    ''' increment, builds a square and rejects it if it equals an earlier set, for up to 1001 draws.
    ''' If every draw is a duplicate, the last one is kept anyway and counted in DuplicateCount.
    ''' Either way exactly one set is added per exercise.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As MagicSquaresValueSet
        Dim numberCollection As TCollection(Of MagicSquaresNumber)
        Dim baseLow, baseHigh As Integer
        Dim base, increment As Integer
        Dim incrementLow, incrementHigh As Integer
        Dim attempts As Integer
        Dim matchFound As Boolean

        ' The properties are copied into locals so the bounds can be adjusted by CheckMinValue
        ' without changing the user's settings.
        baseLow = BaseRangeLow
        baseHigh = BaseRangeHigh
        incrementLow = IncrementRangeLow
        incrementHigh = IncrementRangeHigh

        ' Each low bound is passed through CheckMinValue together with its high bound before any
        ' value is drawn.
        baseLow = CheckMinValue(baseLow, baseHigh)
        incrementLow = CheckMinValue(incrementLow, incrementHigh)

        ' Clear out previously generated values
        ValueSets.Clear()
        ' Reset here because it counts only the duplicates from this run.
        DuplicateCount = 0

        ' With NumberOfExercises at zero or below the loop body never runs and ValueSets stays
        ' empty.
        For i As Integer = 0 To NumberOfExercises - 1
            attempts = 0

            ' The loop ends either through Exit Do, when a unique set is added, or when attempts
            ' passes 1000 after the forced add. No draw can leave the exercise without a set.
            Do
                ' The +1 makes the high bound reachable under an exclusive upper bound, as with
                ' System.Random. With low 4 and high 8, bases 4 to 8 can come out.
                base = MyRandom.Next(baseLow, baseHigh + 1)
                increment = MyRandom.Next(incrementLow, incrementHigh + 1)

                If SquareSize = MagicSquaresSizeEnumeration.ThreeXThree Then
                    numberCollection = GetMagicSquareValues3x3(base, increment)
                Else
                    numberCollection = GetMagicSquareValues4x4(base, increment)
                End If

                ' Check for duplicates
                For j As Integer = 0 To (i - 1)
                    ' Compares the candidate only with the sets already accepted for earlier
                    ' exercises (indexes 0 to i - 1). For the first exercise nothing is compared,
                    ' and matchFound keeps its initial False.
                    If ValueSets(j).IsEqual(numberCollection) Then
                        matchFound = True
                        Exit For
                    Else
                        matchFound = False
                    End If
                Next

                ' If a duplicate was found, are we done trying to find a unique set?
                If matchFound = False Then
                    ' No, add it to the list
                    valueSet = New MagicSquaresValueSet
                    ' A unique candidate is stored along with the current size, so each set keeps
                    ' the size it was generated with.
                    valueSet.AddNumbers(numberCollection)
                    valueSet.SquareSize = SquareSize
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' When the duplicate happens on draw 1000, the candidate is stored anyway. The
                    ' increment that follows makes attempts 1001, which ends the loop.
                    If attempts = 1000 Then
                        ' yes, duplicate the last one we tried
                        valueSet = New MagicSquaresValueSet
                        valueSet.AddNumbers(numberCollection)
                        valueSet.SquareSize = SquareSize
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                    ' Counts every rejected draw, so the forced add happens on the 1001st draw.
                    attempts += 1
                End If
            Loop Until attempts > 1000

        Next

        ' Notify the user of duplicate exercises
        If DuplicateCount > 0 Then
            ' Only raises the flag; it stays set from earlier runs because it is never cleared
            ' here.
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Returns nine cells in row order. Each cell is (base + k) * increment for k from -4 to 4,
    ''' using each k once. In every table each row, column and diagonal has offsets that add to 0,
    ''' so every line sums to 3 * base * increment. Example: base 5, increment 2, case 0 gives 16 6
    ''' 8 / 2 10 18 / 12 14 4, and each line sums to 30.
    ''' </summary>
    Private Function GetMagicSquareValues3x3(base As Integer, increment As Integer) As TCollection(Of MagicSquaresNumber)

        Dim squares As New TCollection(Of MagicSquaresNumber)
        Dim element As MagicSquaresNumber

        ' Set up a collection of 9 empty squares  the default of zero when the MagicSquareNumber object is instantiated
        For i As Integer = 0 To 8
            ' Each cell is a separate object, because the cases below set the values by index.
            element = New MagicSquaresNumber
            squares.Add(element)
        Next

        ' Randomly place different permutations of magic squares into the array
        Select Case MyRandom.Next(8)
            ' The eight cases are rotations and reflections of one arrangement with base *
            ' increment fixed in the centre cell (index 4). Next(8) selects among cases 0 to 7.
            Case 0
                squares(0).Value = (base + 3) * increment
                squares(1).Value = (base - 2) * increment
                squares(2).Value = (base - 1) * increment
                squares(3).Value = (base - 4) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base + 4) * increment
                squares(6).Value = (base + 1) * increment
                squares(7).Value = (base + 2) * increment
                squares(8).Value = (base - 3) * increment
            Case 1
                squares(0).Value = (base - 3) * increment
                squares(1).Value = (base + 2) * increment
                squares(2).Value = (base + 1) * increment
                squares(3).Value = (base + 4) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base - 4) * increment
                squares(6).Value = (base - 1) * increment
                squares(7).Value = (base - 2) * increment
                squares(8).Value = (base + 3) * increment
            Case 2
                squares(0).Value = (base - 1) * increment
                squares(1).Value = (base + 4) * increment
                squares(2).Value = (base - 3) * increment
                squares(3).Value = (base - 2) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base + 2) * increment
                squares(6).Value = (base + 3) * increment
                squares(7).Value = (base - 4) * increment
                squares(8).Value = (base + 1) * increment
            Case 3
                squares(0).Value = (base + 1) * increment
                squares(1).Value = (base - 4) * increment
                squares(2).Value = (base + 3) * increment
                squares(3).Value = (base + 2) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base - 2) * increment
                squares(6).Value = (base - 3) * increment
                squares(7).Value = (base + 4) * increment
                squares(8).Value = (base - 1) * increment
            Case 4
                squares(0).Value = (base + 1) * increment
                squares(1).Value = (base + 2) * increment
                squares(2).Value = (base - 3) * increment
                squares(3).Value = (base - 4) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base + 4) * increment
                squares(6).Value = (base + 3) * increment
                squares(7).Value = (base - 2) * increment
                squares(8).Value = (base - 1) * increment
            Case 5
                squares(0).Value = (base - 3) * increment
                squares(1).Value = (base + 4) * increment
                squares(2).Value = (base - 1) * increment
                squares(3).Value = (base + 2) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base - 2) * increment
                squares(6).Value = (base + 1) * increment
                squares(7).Value = (base - 4) * increment
                squares(8).Value = (base + 3) * increment
            Case 6
                squares(0).Value = (base - 1) * increment
                squares(1).Value = (base - 2) * increment
                squares(2).Value = (base + 3) * increment
                squares(3).Value = (base + 4) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base - 4) * increment
                squares(6).Value = (base - 3) * increment
                squares(7).Value = (base + 2) * increment
                squares(8).Value = (base + 1) * increment
            Case 7
                squares(0).Value = (base + 3) * increment
                squares(1).Value = (base - 4) * increment
                squares(2).Value = (base + 1) * increment
                squares(3).Value = (base - 2) * increment
                squares(4).Value = (base) * increment
                squares(5).Value = (base + 2) * increment
                squares(6).Value = (base - 1) * increment
                squares(7).Value = (base + 4) * increment
                squares(8).Value = (base - 3) * increment
        End Select

        ' An increment of 0 makes every cell 0, so the square is still magic but every draw with
        ' that increment is identical.
        Return squares

    End Function

    ''' <summary>
    ''' Returns sixteen cells in row order. Each cell is an offset from 1 to 16, each used once,
    ''' plus the shift base * increment. Case 0's rows, columns and diagonals each add their offsets
    ''' to 34, so each of its lines sums to 34 + 4 * base * increment. With base 5 and increment 2
    ''' the shift is 10 and each line sums to 74.
    ''' </summary>
    Private Function GetMagicSquareValues4x4(base As Integer, increment As Integer) As TCollection(Of MagicSquaresNumber)

        Dim generatedValue As Integer
        Dim squares As New TCollection(Of MagicSquaresNumber)
        Dim element As MagicSquaresNumber

        ' Set up a collection of 16 empty squares  the default of zero when the MagicSquareNumber object is instantiated
        For i As Integer = 0 To 15
            ' Each cell is its own object so the table below can set values by index.
            element = New MagicSquaresNumber
            squares.Add(element)
        Next

        ' Randomly place different permutations of magic squares into the array
        generatedValue = MyRandom.Next(10)

        ' One of ten fixed offset tables is chosen by the value drawn with Next(10). Unlike the 3
        ' x 3 version, the increment only feeds the shift here, so it does not change the spacing
        ' between cells.
        If generatedValue = 0 Then
            squares(0).Value = 1 + base * increment
            squares(1).Value = 8 + base * increment
            squares(2).Value = 10 + base * increment
            squares(3).Value = 15 + base * increment
            squares(4).Value = 12 + base * increment
            squares(5).Value = 13 + base * increment
            squares(6).Value = 3 + base * increment
            squares(7).Value = 6 + base * increment
            squares(8).Value = 7 + base * increment
            squares(9).Value = 2 + base * increment
            squares(10).Value = 16 + base * increment
            squares(11).Value = 9 + base * increment
            squares(12).Value = 14 + base * increment
            squares(13).Value = 11 + base * increment
            squares(14).Value = 5 + base * increment
            squares(15).Value = 4 + base * increment
        ElseIf generatedValue = 1 Then
            squares(0).Value = 3 + base * increment
            squares(1).Value = 6 + base * increment
            squares(2).Value = 9 + base * increment
            squares(3).Value = 16 + base * increment
            squares(4).Value = 13 + base * increment
            squares(5).Value = 12 + base * increment
            squares(6).Value = 7 + base * increment
            squares(7).Value = 2 + base * increment
            squares(8).Value = 8 + base * increment
            squares(9).Value = 1 + base * increment
            squares(10).Value = 14 + base * increment
            squares(11).Value = 11 + base * increment
            squares(12).Value = 10 + base * increment
            squares(13).Value = 15 + base * increment
            squares(14).Value = 4 + base * increment
            squares(15).Value = 5 + base * increment
        ElseIf generatedValue = 2 Then
            squares(0).Value = 4 + base * increment
            squares(1).Value = 14 + base * increment
            squares(2).Value = 7 + base * increment
            squares(3).Value = 9 + base * increment
            squares(4).Value = 15 + base * increment
            squares(5).Value = 1 + base * increment
            squares(6).Value = 12 + base * increment
            squares(7).Value = 6 + base * increment
            squares(8).Value = 10 + base * increment
            squares(9).Value = 8 + base * increment
            squares(10).Value = 13 + base * increment
            squares(11).Value = 3 + base * increment
            squares(12).Value = 5 + base * increment
            squares(13).Value = 11 + base * increment
            squares(14).Value = 2 + base * increment
            squares(15).Value = 16 + base * increment
        ElseIf generatedValue = 3 Then
            squares(0).Value = 6 + base * increment
            squares(1).Value = 3 + base * increment
            squares(2).Value = 16 + base * increment
            squares(3).Value = 9 + base * increment
            squares(4).Value = 15 + base * increment
            squares(5).Value = 10 + base * increment
            squares(6).Value = 5 + base * increment
            squares(7).Value = 4 + base * increment
            squares(8).Value = 1 + base * increment
            squares(9).Value = 8 + base * increment
            squares(10).Value = 11 + base * increment
            squares(11).Value = 14 + base * increment
            squares(12).Value = 12 + base * increment
            squares(13).Value = 13 + base * increment
            squares(14).Value = 2 + base * increment
            squares(15).Value = 7 + base * increment
        ElseIf generatedValue = 4 Then
            squares(0).Value = 16 + base * increment
            squares(1).Value = 7 + base * increment
            squares(2).Value = 9 + base * increment
            squares(3).Value = 2 + base * increment
            squares(4).Value = 10 + base * increment
            squares(5).Value = 1 + base * increment
            squares(6).Value = 15 + base * increment
            squares(7).Value = 8 + base * increment
            squares(8).Value = 5 + base * increment
            squares(9).Value = 14 + base * increment
            squares(10).Value = 4 + base * increment
            squares(11).Value = 11 + base * increment
            squares(12).Value = 3 + base * increment
            squares(13).Value = 12 + base * increment
            squares(14).Value = 6 + base * increment
            squares(15).Value = 13 + base * increment
        ElseIf generatedValue = 5 Then
            squares(0).Value = 7 + base * increment
            squares(1).Value = 13 + base * increment
            squares(2).Value = 12 + base * increment
            squares(3).Value = 2 + base * increment
            squares(4).Value = 4 + base * increment
            squares(5).Value = 10 + base * increment
            squares(6).Value = 15 + base * increment
            squares(7).Value = 5 + base * increment
            squares(8).Value = 14 + base * increment
            squares(9).Value = 8 + base * increment
            squares(10).Value = 1 + base * increment
            squares(11).Value = 11 + base * increment
            squares(12).Value = 9 + base * increment
            squares(13).Value = 3 + base * increment
            squares(14).Value = 6 + base * increment
            squares(15).Value = 16 + base * increment
        ElseIf generatedValue = 6 Then
            squares(0).Value = 9 + base * increment
            squares(1).Value = 2 + base * increment
            squares(2).Value = 16 + base * increment
            squares(3).Value = 7 + base * increment
            squares(4).Value = 15 + base * increment
            squares(5).Value = 8 + base * increment
            squares(6).Value = 10 + base * increment
            squares(7).Value = 1 + base * increment
            squares(8).Value = 4 + base * increment
            squares(9).Value = 11 + base * increment
            squares(10).Value = 5 + base * increment
            squares(11).Value = 14 + base * increment
            squares(12).Value = 6 + base * increment
            squares(13).Value = 13 + base * increment
            squares(14).Value = 3 + base * increment
            squares(15).Value = 12 + base * increment
        ElseIf generatedValue = 7 Then
            squares(0).Value = 14 + base * increment
            squares(1).Value = 2 + base * increment
            squares(2).Value = 11 + base * increment
            squares(3).Value = 7 + base * increment
            squares(4).Value = 15 + base * increment
            squares(5).Value = 3 + base * increment
            squares(6).Value = 10 + base * increment
            squares(7).Value = 6 + base * increment
            squares(8).Value = 1 + base * increment
            squares(9).Value = 13 + base * increment
            squares(10).Value = 8 + base * increment
            squares(11).Value = 12 + base * increment
            squares(12).Value = 4 + base * increment
            squares(13).Value = 16 + base * increment
            squares(14).Value = 5 + base * increment
            squares(15).Value = 9 + base * increment
        ElseIf generatedValue = 8 Then
            squares(0).Value = 8 + base * increment
            squares(1).Value = 11 + base * increment
            squares(2).Value = 13 + base * increment
            squares(3).Value = 2 + base * increment
            squares(4).Value = 1 + base * increment
            squares(5).Value = 14 + base * increment
            squares(6).Value = 12 + base * increment
            squares(7).Value = 7 + base * increment
            squares(8).Value = 10 + base * increment
            squares(9).Value = 5 + base * increment
            squares(10).Value = 3 + base * increment
            squares(11).Value = 16 + base * increment
            squares(12).Value = 15 + base * increment
            squares(13).Value = 4 + base * increment
            squares(14).Value = 6 + base * increment
            squares(15).Value = 9 + base * increment
        ElseIf generatedValue = 9 Then
            squares(0).Value = 10 + base * increment
            squares(1).Value = 11 + base * increment
            squares(2).Value = 5 + base * increment
            squares(3).Value = 8 + base * increment
            squares(4).Value = 15 + base * increment
            squares(5).Value = 2 + base * increment
            squares(6).Value = 16 + base * increment
            squares(7).Value = 1 + base * increment
            squares(8).Value = 6 + base * increment
            squares(9).Value = 7 + base * increment
            squares(10).Value = 9 + base * increment
            squares(11).Value = 12 + base * increment
            squares(12).Value = 3 + base * increment
            squares(13).Value = 14 + base * increment
            squares(14).Value = 4 + base * increment
            squares(15).Value = 13 + base * increment
        End If

        Return squares

    End Function

    ''' <summary>
    ''' For each value set, the solution is computed before SetHints is called with the current
    ''' Hints count. Generation, loading and the clue-only update all run this so the clues follow
    ''' the latest setting.
    ''' </summary>
    Private Sub SetSolutions()
        For Each vs As MagicSquaresValueSet In ValueSets
            vs.CalculateSolution()
            vs.SetHints(Hints)
        Next
    End Sub

    ''' <summary>
    ''' Throws away the current Items and creates one exercise per value set. ExerciseIndex records
    ''' each exercise's position, which EditItem later uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exerciseIndex As Integer
        Dim exercise As MagicSquaresExercise

        Items.Clear()
        For exerciseIndex = 0 To ValueSets.Count - 1
            exercise = New MagicSquaresExercise(ValueSets(exerciseIndex))
            exercise.ExerciseIndex = exerciseIndex
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Asks every item to build its structure. The loop is typed as the base Exercise, so it does
    ''' not need the specific exercise type.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies the current appearance, cell size, label text and numbering to every exercise, then
    ''' computes dimensions in a second pass, once every exercise has its format and number. The For
    ''' Each casts each item to MagicSquaresExercise, so Items must hold only that type, as
    ''' CreateExercises ensures.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As MagicSquaresExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize, MagicNumberLabelText)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As MagicSquaresExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim TmpValueSets As New TCollection(Of MagicSquaresValueSet)
        Dim TmpItems As New ItemCollection
        Dim ScrambledIndex As TCollection(Of Integer)

        ' Gets a reordering of indexes 0 to Count - 1. Entry i names the old set that moves to
        ' position i.
        ScrambledIndex = GetScrambledIntegers(ValueSets.Count)

        ' Create a scrambled list of exercise values
        For i As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken before the collections are cleared below, so the clearing cannot
            ' affect them.
            TmpValueSets.Add(ValueSets(ScrambledIndex(i)).Clone)
            TmpItems.Add(Items(ScrambledIndex(i)).Clone)
        Next

        ' Clear the old collections
        ValueSets.Clear()
        ' Items is emptied here as well as in CreateExercises; the new exercises are rebuilt from
        ' the reordered value sets.
        Items.Clear()

        ' Set the TCollections equal to the tmp collections
        For Each vs As MagicSquaresValueSet In TmpValueSets
            ' Copies the reordered sets back into the same collection instance, so anything
            ' holding a reference to ValueSets sees the new order.
            ValueSets.Add(vs.Clone)
        Next

        ' Exercises and structure are rebuilt so each exercise's index matches its new position;
        ' no layout refresh is done here.
        CreateExercises()
        CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the set as one element: the General-category properties, then the base class's
    ''' content, then a ValueSets element with one child per value set. ReadElement reads this same
    ''' nesting back.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If IsNothing(writer) Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' The value sets are wrapped in their own element so ReadElement can find them by name and
        ' treat every child element as one set.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' Closes the outer element. The WriteEndElement just above closed ValueSets.
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, without value sets, so the saved options can be applied to another
    ''' set without carrying its numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If IsNothing(writer) Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Mirrors WriteElement. It reads the General properties and the base content, then finds the
    ''' first ValueSets descendant and builds one value set from each child element. Loaded sets are
    ''' appended to whatever ValueSets already holds, and Items is rebuilt from them later by
    ''' SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPath.XPathNodeIterator)
        If Not (iterator Is Nothing) Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim childNodeIterator As XPath.XPathNodeIterator
            Dim valueSetIterator As XPath.XPathNodeIterator

            ' Only the first match is used: MoveNext is called once before Current is read.
            childNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            childNodeIterator.MoveNext()
            valueSetIterator = childNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext
                    Dim vs As New MagicSquaresValueSet
                    ' Each value set receives an iterator over its own child elements, not the set
                    ' element itself.
                    Dim tmpIterator As XPath.XPathNodeIterator = valueSetIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    vs.ReadXml(tmpIterator)
                    ValueSets.Add(vs)
                Loop
            End If

        End If
    End Sub

    ''' <summary>
    ''' Counterpart of WriteOptions. It restores settings only and leaves ValueSets untouched; a
    ''' null iterator is ignored.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPath.XPathNodeIterator)
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the item is a MagicSquaresExercise and its editor reports a change.
    ''' The answer bank entry at that exercise's index is then replaced with its new formatted
    ''' solution. Any other item, a null item or a cancelled edit returns False without changes.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If Not (item Is Nothing) Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As MagicSquaresExercise = TryCast(item, MagicSquaresExercise)
                If Not (exercise Is Nothing) Then
                    If exercise.Edit Then
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the field references, so without the next line both objects would
    ''' hold the same value-set collection.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim ex As MagicSquares = MyBase.MemberwiseClone()

        ' Gives the copy the result of cloning the collection before the base class finishes the
        ' copy.
        ex._valueSets = _valueSets.Clone
        ex = MyBase.Clone(ex)

        Return ex
    End Function

#End Region

End Class
